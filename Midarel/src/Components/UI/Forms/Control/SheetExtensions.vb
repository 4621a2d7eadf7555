Imports System.Runtime.CompilerServices
Imports GrapeCity.Win.ElTabelleSheet

Namespace Components.UI.Forms.Control

    ''' <summary>
    ''' Runs a grid key action on a sheet from code, as the key bound to it would. The settings
    ''' window's zone sheet commits the open cell edit this way when a block of cells is selected,
    ''' so the selection it reads next is not held by an editor.
    ''' </summary>
    Public Module SheetExtensions

        <Extension()>
        Public Sub KeyAction(ByVal sheet As Sheet, ByVal action As GrapeCity.Win.ElTabelleSheet.KeyAction)
            Select Case action
                Case GrapeCity.Win.ElTabelleSheet.KeyAction.EndEdit
                    sheet.EditState = False
                Case Else
                    Throw New NotSupportedException("Key action " & CInt(action).ToString() & " is not run from code.")
            End Select
        End Sub

    End Module

End Namespace
