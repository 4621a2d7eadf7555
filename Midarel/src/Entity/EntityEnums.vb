Imports PSC.Framework.Attribute

Namespace Entity

    ''' <summary>
    ''' The groups of device data that a job truncates, restores or measures. Each group is one bit,
    ''' so a job combines them with Or (or +, while they share no bit). The Value of a member is the
    ''' key of its file mappings ("truncate_..."); the device's TruncateCollection lists its folders.
    ''' The script steps walk [Enum].GetValues and take every member whose bits are all set, so every
    ''' member but None carries a Value. All and ITZOnly are the two combinations that MainWindow
    ''' builds for the initialize job of an ITZ system and names in the server's parameters.
    ''' </summary>
    <Flags()>
    Public Enum TruncateGroup
        <Value(Nothing)> None = 0
        <Value("truncate_setting")> Setting = &H1
        <Value("truncate_schedule")> Schedule = &H2
        <Value("truncate_alarm")> Alarm = &H4
        <Value("truncate_report")> Report = &H8
        <Value("truncate_update")> Update = &H10
        <Value("truncate_trend")> Trend = &H20
        <Value("truncate_history")> History = &H40
        <Value("truncate_icon")> Icon = &H80
        <Value("truncate_restore")> Restore = &H100
        <Value("truncate_other")> Other = &H400
        <Value("truncate_layout")> Layout = &H800
        <Value("truncate_position")> Position = &H1000
        <Value("truncate_controller_backup")> ControllerBackup = &H2000
        <Value("truncate_compliant_initialize")> CompliantInitialize = &H4000
        <Value("truncate_siserver")> SiServer = &H8000
        <Value("truncate_it_hard_disk")> ITHardDisk = &H10000
        <Value("truncate_itz")> ITZ = &H20000
        <Value("truncate_v2_initialize")> V2Initialize = &H40000
        <Value("truncate_compliant_trend")> CompliantTrend = &H80000
        <Value("truncate_restore_default_trend")> RestoreDefaultTrend = &H100000
        <Value("truncate_upgrade_initialize")> UpgradeInitialize = &H200000
        <Value("truncate_trend_controller_backup")> TrendControllerBackup = &H400000
        <Value("truncate_initialize")> Initialize = &H800000
        <Value("truncate_report_spooler")> ReportSpooler = &H1000000
        <Value("truncate_align_grid")> AlignGrid = &H2000000
        <Value("truncate_point_log")> PointLog = &H4000000
        <Value("truncate_application")> Application = &H8000000
        ''' <summary>Initialize with the hard disk: everything the ITZ initialize deletes.</summary>
        <Value("truncate_all")> All = CompliantInitialize Or ITHardDisk
        ''' <summary>Initialize of the ITZ data only.</summary>
        <Value("truncate_itz_only")> ITZOnly = CompliantInitialize Or ITZ
    End Enum

    ''' <summary>
    ''' What the jobs do with the files of a file mapping. Both programs read the same mapping files;
    ''' where they name one operation differently the names share a value (Zip = Backup: stored in
    ''' the archive; PathReset = Overwrite: extracted under the mapping's Name; SearchSubFolder =
    ''' RelocateDirectory: the last segment of Name is the file name). MidarelSFC reads the flags
    ''' under its FileOperationSetting names: Deployment = Download (a downloaded file goes into the
    ''' definition folder), Recent = Backup (only the newest dated file is taken).
    ''' </summary>
    <Flags()>
    Public Enum FileOperation
        None = 0
        ''' <summary>Downloaded from the device (counted in sizes and traffic).</summary>
        Download = &H1
        Deployment = Download
        ''' <summary>Deleted on the device by the truncate steps.</summary>
        Remove = &H2
        ''' <summary>Stored in the backup archive and listed in backup.txt.</summary>
        Backup = &H4
        Zip = Backup
        Recent = Backup
        ''' <summary>Uploaded back to the device by the restore steps.</summary>
        Restore = &H8
        ''' <summary>Handed to the ReportFileManager as a report file.</summary>
        Convert = &H10
        Overwrite = &H20
        PathReset = Overwrite
        RelocateDirectory = &H40
        SearchSubFolder = RelocateDirectory
        ''' <summary>Uploaded by restore_notexist_data only where the device lacks the file.</summary>
        Exists = &H80
    End Enum

    ''' <summary>
    ''' The kind of report a file mapping holds. The programs name the daily and monthly kinds
    ''' differently (Daily/Day, Monthly/Month), so those names share a value.
    ''' </summary>
    Public Enum ReportType
        None = 0
        Daily = 1
        Day = Daily
        Monthly = 2
        Month = Monthly
        ''' <summary>A mapping whose missing files are reported apart (check_exists, status 14).</summary>
        Dirty = 3
    End Enum

End Namespace
