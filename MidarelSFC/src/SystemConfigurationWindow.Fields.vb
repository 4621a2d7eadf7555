' Holds the window's editing and selection state, builds its controls at construction, and
' releases designer components on disposal.
Imports System.ComponentModel

Imports GrapeCity.Win.ElTabelleSheet
Imports GrapeCity.Win.ElTabelleSheet.Editors
Imports GrapeCity.Win.ElTabelleSheet.Reports

Imports pscFramework.Common
Imports pscFramework.UI.Forms


Partial Public Class SystemConfigurationWindow
  Inherits BaseWindow

#Region " Feilds "

#End Region


#Region " Members "

  ''' <summary>
  ''' 編集されていることを示す値.
  ''' </summary>
  Private _isEdited As Boolean = False

  ''' <summary>
  ''' プログラムによる操作実行中であることを示す値.
  ''' </summary>
  Private _isRun As Boolean = False

  ''' <summary>
  ''' 室内ユニットシートがアクティブか確認してから処理するためのフラグ
  ''' </summary>
  Private _isChangeControlIndoor As Boolean = False

  ''' <summary>
  ''' 選択中のゲートウェイ番号.
  ''' </summary>
  Private _selectedGatawayNo As Integer = 1

  ''' <summary>
  ''' List of combo items, created empty for each window instance.
  ''' </summary>
  Private _dividTypeComboItems As New List(Of ComboItem)

  ''' <summary>
  ''' Indoorシートのコントロール操作中フラグ
  ''' </summary>
  Private _indoorCtrlPress As Boolean = False
  ''' <summary>
  ''' シート参照操作用：1つ前のアクティブセルの値を保持
  ''' </summary>
  Private _oldActiveCellValue As String = String.Empty
#End Region

  ''' <summary>
  ''' Field initializers, such as the gateway number starting at 1, run before InitializeComponent
  ''' builds the designer controls.
  ''' </summary>
  Public Sub New()
    InitializeComponent()
  End Sub

  ''' <summary>
  ''' 破棄イベント処理.
  ''' </summary>
  ''' <remarks></remarks>
  <System.Diagnostics.DebuggerNonUserCode()>
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    ' Designer components are released only on explicit disposal, not from the finalizer, and only
    ' if the container exists.
    If disposing AndAlso components IsNot Nothing Then
      components.Dispose()
    End If
    ' Base cleanup runs in every case.
    MyBase.Dispose(disposing)
  End Sub

End Class
