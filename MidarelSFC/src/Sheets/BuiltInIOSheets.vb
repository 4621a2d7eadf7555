' Loads the built-in I/O channel settings from `Settings.CompliantSetting.BuiltInIOInterface` into
' a sheet. Each interface owns a block of 12 rows, with one row per channel. The `Channel` object
' is kept in the row's `Tag`, and the row shows its I/O function and signal logic. `Reentrant` is
' switched off while filling and restored in `Finally`.
Imports Midarel.SFC.UI.Forms.Control
Imports GrapeCity.Win.ElTabelleSheet
Imports PSC.Framework.Resources
Imports PSC.Framework.UI.Forms.Control
Imports Midarel.Entity
Imports Midarel.SFC.Manager
Imports Midarel.SFC.Entity
Imports Midarel.SFC.UI.Forms
Imports PSC.Framework.UI.Forms
Imports PSC.Framework.Util
Imports PSC.Framework.Attribute

Namespace Sheets
    Public Class BuiltInIOSheets
        Inherits AbstractSheets

#Region "Constructors"

        Public Sub New(ByVal sheets As SettingSheet, ByVal settings As Midarel.Entity.Settings)
            MyBase.New(sheets, settings)
        End Sub

#End Region

#Region "Method"

        Public Overrides Sub SetValue()

            Const targetIndex As Integer = 0

            Try
                Me.Sheets.BeginOperation()
                Me.Sheets.Reentrant = False

                ' The loop starts at `targetIndex`, which is 0, so every interface in the array is
                ' loaded.
                For i As Integer = targetIndex To Settings.CompliantSetting.BuiltInIOInterface.Length - 1
                    Dim io As RelayInterface = Settings.CompliantSetting.BuiltInIOInterface(i)

                    For chanNum As Integer = 0 To io.Channels.Length - 1
                        ' The row index is the interface index times 12 plus the channel number.
                        ' Example: interface 1, channel 3 goes to row 15. Blocks do not overlap as
                        ' long as no interface has more than 12 channels.
                        Dim row As Row = Me.Sheets.Rows(0 + i * 12 + chanNum)
                        Dim chan As Channel = io.Channels(chanNum)
                        row.Tag = chan

                        '' IO機能（ハードウェアと異なる）
                        Me.Sheets.SetValue(CInt(InterfaceBuiltInIOColumns.IOFunction), row.Index, chan.IOFunction)

                        '' コンタクト
                        Me.Sheets.SetValue(CInt(InterfaceBuiltInIOColumns.SignalLogical), row.Index, chan.SignalLogic)

                    Next

                Next

            Finally
                ' The flag is restored before `EndOperation`, so normal edit handling resumes even
                ' when filling throws.
                Me.Sheets.Reentrant = True
                Me.Sheets.EndOperation()
            End Try

        End Sub

#End Region

    End Class
End Namespace
