' Holds a model's default settings: template and address file locations, sheet name, language and
' a set of feature switches, all plain properties with initial values. Clone builds a new instance
' by assigning each property across, Equals compares the same properties one by one, and
' GetHashCode combines the same set. The three members must list identical properties for copies
' and comparisons to stay consistent. Strings start as "" and flags as False, so two freshly built
' instances are equal.
Namespace Entity
    ''' <summary>
    ''' When a property is added, it must also be added to Clone, to the condition in Equals and to
    ''' GetHashCode; a property left out is silently reset in copies or ignored by comparisons.
    ''' </summary>
    Public Class CorrespondenceDefault
        Implements ICloneable, IEquatable(Of CorrespondenceDefault)


        ''' <summary>
        ''' テーブル定義書雛型の保存先ファイルパスを取得または設定します
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property TemplateFilePath() As String = ""

        ''' <summary>
        ''' アドレスファイルの保存先フォルダパスを取得または設定します
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property AddressFilePath() As String = ""

        ''' <summary>
        ''' アドレス表のシート名を取得または設定します
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property AddressSheetName() As String = ""

        ''' <summary>
        ''' 表記言語を取得または設定します
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Language() As String = ""

        ''' <summary>
        ''' グラフ機能の設定が使用可能かを取得または設定します
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property AllowSettingGraph() As Boolean = False

        ''' <summary>
        ''' 複数チャンネルのパルス値を集計し、１チャンネル分のように表示する機能を使用可能かを取得または設定します
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property AllowGroupingPulseChannel() As Boolean = False

        ''' <summary>
        ''' Web解除時の再起動を必要とするかを取得または設定します
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property NeedWebReboot() As Boolean = False

        ''' <summary>
        ''' メール設定の有効無効を取得または設定します
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property MailSetting() As String = ""

        ''' <summary>
        ''' 認証方式へ対応しているかを取得または設定します
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property SupportAuthentication() As String = ""

        ''' <summary>
        ''' 接続方法(SMTPS,STARTTLS)へ対応しているかを取得または設定します
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property SupportedSmtpConnectionSecurity() As Boolean = False

        ''' <summary>
        ''' ログアップロード設定の追加アップロードファイル拡張子を設定します
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property AdditionalUploadFileExtensions() As String = ""

        ''' <summary>
        ''' 上書き保存/書込処理を対応しているかを取得または設定します
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Overwrite() As Boolean = False

        ''' <summary>
        ''' ログイン中機種にてアップロード可能なファイルを取得または設定します
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property UploadableAdditionalFile() As String = ""

        ''' <summary>
        ''' 変換機能使用区分を取得または設定します
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Convertion() As ConvertionUses = ConvertionUses.None

        ''' <summary>
        ''' 二設定スケジュールを使用できるかを取得または設定します
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property AllowDualSetPointSchedule() As Boolean = False

        ''' <summary>
        ''' サマータイム処理を行うかを取得または設定します
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property CorrectSummerTime() As Boolean = False

        ''' <summary>
        ''' コントロールオブジェクトの換気設定項目（モードタイプ）を使用できるかを取得または設定します
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property AllowControlObjectVentilationMode() As Boolean = False

        ''' <summary>
        ''' コントロールオブジェクトの換気設定項目（能力タイプ）を使用できるかを取得または設定します
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property AllowControlObjectVentilationCapacity() As Boolean = False

        ''' <summary>
        ''' コントロールオブジェクトの換気設定項目（運転タイプ）を使用できるかを取得または設定します
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property AllowControlObjectVentilationOperation() As Boolean = False

        ''' <summary>
        ''' ローカルID（内機表示アドレス）[IU01]のMaskパターンを取得または設定します
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks>例) [0-18]-[0-15]-[0-63]</remarks>
        Public Property LocalIDMaskPattern() As String = ""

        ''' <summary>
        ''' Unlike its neighbours this property carries no summary; it is copied, compared and
        ''' hashed together with the other string settings.
        ''' </summary>
        Public Property DefaultLocalID() As String = ""

        ''' <summary>
        ''' 制御可能な機種を取得または設定します
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property EnableControlModels() As AllowControlModels = AllowControlModels.None

        ''' <summary>
        ''' 全外可圧縮機台数を取得または設定します
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property MaximumAllOutdoorCount() As Integer = 0

        ''' <summary>
        ''' 空間商品用一体機能が使用可能かを取得または設定します
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property TogetherRemoteMonitoring() As Boolean = False

        ''' <summary>
        ''' 設定コードを使用する一体遠隔方式かを取得または設定します
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks>Falseの場合は単体方式(vdu)</remarks>
        Public Property TogetherRemoteMonitoringType() As Boolean = False

        ''' <summary>
        ''' 詳細設定モード使用可能かを取得または設定します
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property DetailSettingMode() As Boolean = False

        ''' <summary>
        ''' 中東ESMAに対応しているかを取得または設定します
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property AllowMiddleEastESMA() As Boolean = False

        ''' <summary>
        ''' IPアドレス検索に対応する機種であるかを取得または設定します。
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property SupportIpAddressSearch() As String = ""

        ''' <summary>
        ''' Assigns each property one by one into a fresh instance; any property missing from this
        ''' list would come out at its initializer value rather than the original's.
        ''' </summary>
        Public Function Clone() As CorrespondenceDefault
            ' The new instance starts with the initializer defaults, which the assignments below
            ' then overwrite.
            Dim ret As New CorrespondenceDefault
            ret.TemplateFilePath = Me.TemplateFilePath
            ret.AddressFilePath = Me.AddressFilePath
            ret.AddressSheetName = Me.AddressSheetName
            ret.Language = Me.Language
            ret.AllowSettingGraph = Me.AllowSettingGraph
            ret.AllowGroupingPulseChannel = Me.AllowGroupingPulseChannel
            ret.NeedWebReboot = Me.NeedWebReboot
            ret.MailSetting = Me.MailSetting
            ret.SupportAuthentication = Me.SupportAuthentication
            ret.SupportedSmtpConnectionSecurity = Me.SupportedSmtpConnectionSecurity
            ret.AdditionalUploadFileExtensions = Me.AdditionalUploadFileExtensions
            ret.Overwrite = Me.Overwrite
            ret.UploadableAdditionalFile = Me.UploadableAdditionalFile
            ret.Convertion = Me.Convertion
            ret.AllowDualSetPointSchedule = Me.AllowDualSetPointSchedule
            ret.CorrectSummerTime = Me.CorrectSummerTime
            ret.AllowControlObjectVentilationMode = Me.AllowControlObjectVentilationMode
            ret.AllowControlObjectVentilationCapacity = Me.AllowControlObjectVentilationCapacity
            ret.AllowControlObjectVentilationOperation = Me.AllowControlObjectVentilationOperation
            ret.LocalIDMaskPattern = Me.LocalIDMaskPattern
            ret.DefaultLocalID = Me.DefaultLocalID
            ret.EnableControlModels = Me.EnableControlModels
            ret.MaximumAllOutdoorCount = Me.MaximumAllOutdoorCount
            ret.TogetherRemoteMonitoring = Me.TogetherRemoteMonitoring
            ret.TogetherRemoteMonitoringType = Me.TogetherRemoteMonitoringType
            ret.DetailSettingMode = Me.DetailSettingMode
            ret.AllowMiddleEastESMA = Me.AllowMiddleEastESMA
            ret.SupportIpAddressSearch = Me.SupportIpAddressSearch
            Return ret
        End Function
        ''' <summary>
        ''' Satisfies ICloneable by returning the typed Clone boxed as Object; callers holding a
        ''' CorrespondenceDefault reach the typed overload directly.
        ''' </summary>
        Private Function IEquatableClone() As Object Implements System.ICloneable.Clone
            Return Me.Clone()
        End Function

        ''' <summary>
        ''' Nothing and objects of any other type are never equal; TypeOf on Nothing is False, so no
        ''' separate null check is needed.
        ''' </summary>
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            If Not TypeOf obj Is CorrespondenceDefault Then
                Return False
            End If

            ' The cast argument binds to the typed overload below, so both entry points share one
            ' comparison.
            Return Equals(DirectCast(obj, CorrespondenceDefault))
        End Function

        Public Overloads Function Equals(ByVal other As CorrespondenceDefault) As Boolean Implements System.IEquatable(Of CorrespondenceDefault).Equals
            ' Nothing is unequal to every instance.
            If other Is Nothing Then
                Return False
            End If

            ' OrElse stops at the first differing property; all 28 properties that Clone copies
            ' are checked here, in the same order.
            If Me.TemplateFilePath <> other.TemplateFilePath OrElse _
               Me.AddressFilePath <> other.AddressFilePath OrElse _
               Me.AddressSheetName <> other.AddressSheetName OrElse _
               Me.Language <> other.Language OrElse _
               Me.AllowSettingGraph <> other.AllowSettingGraph OrElse _
               Me.AllowGroupingPulseChannel <> other.AllowGroupingPulseChannel OrElse _
               Me.NeedWebReboot <> other.NeedWebReboot OrElse _
               Me.MailSetting <> other.MailSetting OrElse _
               Me.SupportAuthentication <> other.SupportAuthentication OrElse _
               Me.SupportedSmtpConnectionSecurity <> other.SupportedSmtpConnectionSecurity OrElse _
               Me.AdditionalUploadFileExtensions <> other.AdditionalUploadFileExtensions OrElse _
               Me.Overwrite <> other.Overwrite OrElse _
               Me.UploadableAdditionalFile <> other.UploadableAdditionalFile OrElse _
               Me.Convertion <> other.Convertion OrElse _
               Me.AllowDualSetPointSchedule <> other.AllowDualSetPointSchedule OrElse _
               Me.CorrectSummerTime <> other.CorrectSummerTime OrElse _
               Me.AllowControlObjectVentilationMode <> other.AllowControlObjectVentilationMode OrElse _
               Me.AllowControlObjectVentilationCapacity <> other.AllowControlObjectVentilationCapacity OrElse _
               Me.AllowControlObjectVentilationOperation <> other.AllowControlObjectVentilationOperation OrElse _
               Me.LocalIDMaskPattern <> other.LocalIDMaskPattern OrElse _
               Me.DefaultLocalID <> other.DefaultLocalID OrElse _
               Me.EnableControlModels <> other.EnableControlModels OrElse _
               Me.MaximumAllOutdoorCount <> other.MaximumAllOutdoorCount OrElse _
               Me.TogetherRemoteMonitoring <> other.TogetherRemoteMonitoring OrElse _
               Me.TogetherRemoteMonitoringType <> other.TogetherRemoteMonitoringType OrElse _
               Me.DetailSettingMode <> other.DetailSettingMode OrElse _
               Me.AllowMiddleEastESMA <> other.AllowMiddleEastESMA OrElse _
               Me.SupportIpAddressSearch <> other.SupportIpAddressSearch Then
                ' A single difference, such as Language "ja" against "en", is enough to return
                ' here.
                Return False
            End If
            ' Reached only when all 28 pairs match, for example two instances both left at their
            ' defaults.
            Return True
        End Function

        ''' <summary>
        ''' XORs the hash of each property Equals compares, so equal instances hash alike. A
        ''' Nothing string hashes as "", as Equals treats Nothing and "" alike.
        ''' Changing a property while the instance is a dictionary key or set member loses it there.
        ''' </summary>
        Public Overrides Function GetHashCode() As Integer
            ' Boolean.GetHashCode gives 1 for True and 0 for False, so two True flags XOR to 0;
            ' instances that differ only in two flags can share a hash, and Equals still tells
            ' them apart.
            Return If(Me.TemplateFilePath, "").GetHashCode Xor _
                    If(Me.AddressFilePath, "").GetHashCode Xor _
                    If(Me.AddressSheetName, "").GetHashCode Xor _
                    If(Me.Language, "").GetHashCode Xor _
                    Me.AllowSettingGraph.GetHashCode Xor _
                    Me.AllowGroupingPulseChannel.GetHashCode Xor _
                    Me.NeedWebReboot.GetHashCode Xor _
                    If(Me.MailSetting, "").GetHashCode Xor _
                    If(Me.SupportAuthentication, "").GetHashCode Xor _
                    Me.SupportedSmtpConnectionSecurity.GetHashCode Xor _
                    If(Me.AdditionalUploadFileExtensions, "").GetHashCode Xor _
                    Me.Overwrite.GetHashCode Xor _
                    If(Me.UploadableAdditionalFile, "").GetHashCode Xor _
                    Me.Convertion.GetHashCode Xor _
                    Me.AllowDualSetPointSchedule.GetHashCode Xor _
                    Me.CorrectSummerTime.GetHashCode Xor _
                    Me.AllowControlObjectVentilationMode.GetHashCode Xor _
                    Me.AllowControlObjectVentilationCapacity.GetHashCode Xor _
                    Me.AllowControlObjectVentilationOperation.GetHashCode Xor _
                    If(Me.LocalIDMaskPattern, "").GetHashCode Xor _
                    If(Me.DefaultLocalID, "").GetHashCode Xor _
                    Me.EnableControlModels.GetHashCode Xor _
                    Me.MaximumAllOutdoorCount.GetHashCode Xor _
                    Me.TogetherRemoteMonitoring.GetHashCode Xor _
                    Me.TogetherRemoteMonitoringType.GetHashCode Xor _
                    Me.DetailSettingMode.GetHashCode Xor _
                    Me.AllowMiddleEastESMA.GetHashCode Xor _
                    If(Me.SupportIpAddressSearch, "").GetHashCode
        End Function

    End Class
End Namespace
