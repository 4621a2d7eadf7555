' Stand-in for Dart.Ssh (outside library): assembly attributes.

' Sftp.List and its ListEntry are Friend, for Midarel.IT's DartSftpClient only (see ListEntry.vb).
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Midarel.IT")>
