' Holds one model's default flags as a mutable value object. Clone copies every property into a
' fresh instance, and Equals and GetHashCode work over the same nine properties, so instances with
' matching flags compare equal and hash alike. Every property is a Boolean or a nullable Boolean,
' so a clone shares no state with its source.
Namespace Entity
    ''' <summary>
    ''' 対応機種のデフォルト設定を表すエンティティクラスです。
    ''' </summary>
    Public Class CorrespondenceDefault
        Implements ICloneable, IEquatable(Of CorrespondenceDefault)

        Property LayoutFileEnabled As Boolean
        Property PositionFileEnabled As Boolean
        ''' <summary>
        ''' Nothing means the value is unset here, and SystemModelDefault then falls back to the BMS
        ''' options. Equals treats two Nothing values as equal, but Nothing is unequal to False.
        ''' </summary>
        Property TrendFileEnabled As Boolean?
        Property ShouldDeleteLayoutFile As Boolean
        Property ShouldDeleteTrendFile As Boolean
        Property DeleteControllerBackupFileEnabled As Boolean
        Property SearchObjectLogDownloadEnabled As Boolean
        Property UploadTccLinkParameterFile As Boolean
        Property ReportFileDisabled As Boolean

        ''' <summary>
        ''' Returns the strongly typed copy, and the ICloneable implementation below delegates here.
        ''' A property added later must be copied here to reach both clone paths.
        ''' </summary>
        Public Shadows Function Clone() As CorrespondenceDefault
            Dim copy = New CorrespondenceDefault()

            copy.LayoutFileEnabled = LayoutFileEnabled
            copy.PositionFileEnabled = PositionFileEnabled
            copy.TrendFileEnabled = TrendFileEnabled
            copy.ShouldDeleteLayoutFile = ShouldDeleteLayoutFile
            copy.ShouldDeleteTrendFile = ShouldDeleteTrendFile
            copy.DeleteControllerBackupFileEnabled = DeleteControllerBackupFileEnabled
            copy.SearchObjectLogDownloadEnabled = SearchObjectLogDownloadEnabled
            copy.UploadTccLinkParameterFile = UploadTccLinkParameterFile
            copy.ReportFileDisabled = ReportFileDisabled

            Return copy
        End Function
        Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
            Return Clone()
        End Function
        ''' <summary>
        ''' Nothing and objects of other types fail the TypeOf test and give False; otherwise the
        ''' typed overload decides.
        ''' </summary>
        Public Overrides Function Equals(obj As Object) As Boolean
            If Not TypeOf obj Is CorrespondenceDefault Then
                Return False
            End If
            Return Equals(DirectCast(obj, CorrespondenceDefault))
        End Function
        ''' <summary>
        ''' Compares the nine properties in declaration order and stops at the first mismatch. It
        ''' must cover the same properties as GetHashCode so that equal instances always hash alike.
        ''' </summary>
        Public Overloads Function Equals(other As CorrespondenceDefault) As Boolean Implements IEquatable(Of CorrespondenceDefault).Equals
            If other Is Nothing Then Return False

            If Not LayoutFileEnabled.Equals(other.LayoutFileEnabled) Then Return False
            If Not PositionFileEnabled.Equals(other.PositionFileEnabled) Then Return False
            If Not TrendFileEnabled.Equals(other.TrendFileEnabled) Then Return False
            If Not ShouldDeleteLayoutFile.Equals(other.ShouldDeleteLayoutFile) Then Return False
            If Not ShouldDeleteTrendFile.Equals(other.ShouldDeleteTrendFile) Then Return False
            If Not DeleteControllerBackupFileEnabled.Equals(other.DeleteControllerBackupFileEnabled) Then Return False
            If Not SearchObjectLogDownloadEnabled.Equals(other.SearchObjectLogDownloadEnabled) Then Return False
            If Not UploadTccLinkParameterFile.Equals(other.UploadTccLinkParameterFile) Then Return False
            If Not ReportFileDisabled.Equals(other.ReportFileDisabled) Then Return False

            Return True
        End Function
        ''' <summary>
        ''' Boolean.GetHashCode gives 1 for True and 0 for False, and an unset nullable gives 0. The
        ''' result is therefore 31 with its lowest bit flipped once per True flag: all False gives
        ''' 31, one True gives 30, and two give 31 again.
        ''' </summary>
        Public Overrides Function GetHashCode() As Integer
            Return 31 _
                Xor LayoutFileEnabled.GetHashCode() _
                Xor PositionFileEnabled.GetHashCode() _
                Xor TrendFileEnabled.GetHashCode() _
                Xor ShouldDeleteLayoutFile.GetHashCode() _
                Xor ShouldDeleteTrendFile.GetHashCode() _
                Xor DeleteControllerBackupFileEnabled.GetHashCode() _
                Xor SearchObjectLogDownloadEnabled.GetHashCode() _
                Xor UploadTccLinkParameterFile.GetHashCode() _
                Xor ReportFileDisabled.GetHashCode()
        End Function
    End Class
End Namespace
