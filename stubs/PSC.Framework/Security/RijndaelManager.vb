' Stand-in for PSC.Framework.Security.Cryptography.RijndaelManager (outside framework): the cipher of the encrypted script files.
' No working cipher: the keys in the code are hidden placeholders, so encrypted files cannot be read; the programs use plain .xml files.
Imports System.IO

Namespace Security.Cryptography

    Public Class RijndaelManager

        Private Const NotAvailable As String =
            "Encrypted script files are not supported: use a plain .xml file (an app setting such as ""Script"" ending in .xml)."

        Public Sub Encrypt(output As Stream, data As Byte(), password As String)
            Throw New NotSupportedException(NotAvailable)
        End Sub

        Public Sub Decrypt(output As Stream, data As Byte(), password As String)
            Throw New NotSupportedException(NotAvailable)
        End Sub

    End Class

End Namespace
