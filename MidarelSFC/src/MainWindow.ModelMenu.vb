' Connects the model entries under the 50 Hz and 60 Hz menus with the customer stored in
' Parameter.ProjectEntity. ChangeCustomer maps a chosen menu item to a customer value.
' SetModelMenuItemCheck goes the other way: it finds the item for the stored frequency and
' customer and clicks it. GetDefaultCustomer returns a customer from the first available item in a
' fixed order. The Available flags are read by SetModelMenuItemCheck, GetDefaultCustomer and
' RemoveHiddenMenuItems, so availability has to be set before these run. ChangeSecretModeVisible
' adds extra menu entries when IsSecretMode is on.
Option Strict Off

Imports valriviaFramework.Common
Imports Midarel.Manager
Imports System.Resources
Imports Midarel.SFC.Log
Imports Midarel.SFC.Settings
Imports valriviaFramework.UI.Forms
Imports CYLAVEL.SFC.BLL
Imports VALRIVIA.SFC.Library
Imports valriviaFramework.Net
Imports SFC.Uploader
Imports SFC.Manager
Imports Midarel.SFC.Common
Imports Midarel.SFC.Izm

Partial Public Class MainWindow
    Inherits BaseWindow

#Region "343-045 中文变量定义"
#End Region


    ''' <summary>
    ''' Only Customer is written here, never Frequency. An item that matches none of the branches
    ''' leaves Customer unchanged. Items are matched by reference, so the caller must pass the
    ''' designer's own menu item instance.
    ''' </summary>
    Private Sub ChangeCustomer(ByVal item As ToolStripMenuItem)


        If item Is ToolFrequency50HzEuropeModelToolStripMenuItem Then
            Parameter.ProjectEntity.Customer = EuropeModel
        ElseIf item Is ToolFrequency50HzAsiaModelToolStripMenuItem Then
            Parameter.ProjectEntity.Customer = AsiaModel
        ElseIf item Is ToolFrequency50HzNormalModelToolStripMenuItem Then
            Parameter.ProjectEntity.Customer = NormalModel
        ElseIf item Is ToolFrequency50HzChinaModelToolStripMenuItem Then
            Parameter.ProjectEntity.Customer = ChinaModel
        ElseIf item Is ToolFrequency50HzJapanModelToolStripMenuItem Then
            Parameter.ProjectEntity.Customer = JapanModel
        ElseIf item Is ToolFrequency50HzTurkeyModelToolStripMenuItem Then
            Parameter.ProjectEntity.Customer = TurkeyModel
        ElseIf item Is ToolFrequency60HzNormalModelToolStripMenuItem Then
            ' The 50 Hz and 60 Hz Normal items both store NormalModel, and both Japan items store
            ' JapanModel. The customer value alone therefore does not say which frequency menu it
            ' came from.
            Parameter.ProjectEntity.Customer = NormalModel
        ElseIf item Is ToolFrequency60Hz220vModelToolStripMenuItem Then
            Parameter.ProjectEntity.Customer = _220vModel
        ElseIf item Is ToolFrequency60HzKoreaModelToolStripMenuItem Then
            Parameter.ProjectEntity.Customer = KoreaModel
        ElseIf item Is ToolFrequency60HzJapanModelToolStripMenuItem Then
            Parameter.ProjectEntity.Customer = JapanModel
        ElseIf item Is ToolFrequency60HzNorthAmericaModelToolStripMenuItem Then
            Parameter.ProjectEntity.Customer = NorthAmerica
        End If

    End Sub
    ''' <summary>
    ''' 初始默认选择一个
    ''' </summary>
    Private Sub SetModelMenuItemCheck()

        ' This stays Nothing when the stored customer has no entry in the current frequency's
        ' list. For example, EuropeModel at 60 Hz leads to the fallback below.
        Dim targetMenuItem As ToolStripMenuItem = Nothing

        ' Any frequency other than exactly 50, such as 60 or 0, takes the 60 Hz branch.
        If Parameter.ProjectEntity.Frequency = 50 Then

            Select Case Parameter.ProjectEntity.Customer
                Case EuropeModel
                    targetMenuItem = ToolFrequency50HzEuropeModelToolStripMenuItem
                Case AsiaModel
                    targetMenuItem = ToolFrequency50HzAsiaModelToolStripMenuItem
                Case NormalModel
                    targetMenuItem = ToolFrequency50HzNormalModelToolStripMenuItem
                Case ChinaModel
                    targetMenuItem = ToolFrequency50HzChinaModelToolStripMenuItem
                Case JapanModel
                    targetMenuItem = ToolFrequency50HzJapanModelToolStripMenuItem
                Case TurkeyModel
                    targetMenuItem = ToolFrequency50HzTurkeyModelToolStripMenuItem
            End Select

            ' PerformClick raises the item's Click event, so the attached handler runs just as if
            ' the user had clicked it. A matched item that is not Available counts the same as no
            ' match.
            If Not targetMenuItem Is Nothing AndAlso targetMenuItem.Available Then
                targetMenuItem.PerformClick()
            Else
                ' The fallback takes the first available entry in the drop-down's own order, not
                ' the fixed order GetDefaultCustomer uses. If no entry is available, nothing is
                ' clicked.
                For Each item As ToolStripMenuItem In ToolFrequency50HzToolStripMenuItem.DropDownItems
                    If item.Available Then
                        item.PerformClick()
                        Exit For
                    End If
                Next
            End If
        Else

            Select Case Parameter.ProjectEntity.Customer
                Case NormalModel
                    targetMenuItem = ToolFrequency60HzNormalModelToolStripMenuItem
                Case _220vModel
                    targetMenuItem = ToolFrequency60Hz220vModelToolStripMenuItem
                Case KoreaModel
                    targetMenuItem = ToolFrequency60HzKoreaModelToolStripMenuItem
                Case JapanModel
                    targetMenuItem = ToolFrequency60HzJapanModelToolStripMenuItem
                Case NorthAmerica
                    targetMenuItem = ToolFrequency60HzNorthAmericaModelToolStripMenuItem
            End Select

            ' This is the same choice as in the 50 Hz branch, made against the 60 Hz item set.
            If Not targetMenuItem Is Nothing AndAlso targetMenuItem.Available Then
                targetMenuItem.PerformClick()
            Else
                For Each item As ToolStripMenuItem In ToolFrequency60HzToolStripMenuItem.DropDownItems
                    If item.Available Then
                        item.PerformClick()
                        Exit For
                    End If
                Next
            End If
        End If

    End Sub
    ''' <summary>
    ''' 获取默认选择的客户
    ''' </summary>
    Private Function GetDefaultCustomer(ByVal frequency As Integer) As String

        ' The If chain fixes the priority. With Europe hidden and Asia available, the result is
        ' AsiaModel whatever the other items show.
        If frequency = 50 Then
            If ToolFrequency50HzEuropeModelToolStripMenuItem.Available Then
                Return EuropeModel
            ElseIf ToolFrequency50HzAsiaModelToolStripMenuItem.Available Then
                Return AsiaModel
            ElseIf ToolFrequency50HzNormalModelToolStripMenuItem.Available Then
                Return NormalModel
            ElseIf ToolFrequency50HzChinaModelToolStripMenuItem.Available Then
                Return ChinaModel
            ElseIf ToolFrequency50HzJapanModelToolStripMenuItem.Available Then
                Return JapanModel
            ElseIf ToolFrequency50HzTurkeyModelToolStripMenuItem.Available Then
                Return TurkeyModel
            End If
        Else
            If ToolFrequency60HzNormalModelToolStripMenuItem.Available Then
                Return NormalModel
            ElseIf ToolFrequency60Hz220vModelToolStripMenuItem.Available Then
                Return _220vModel
            ElseIf ToolFrequency60HzKoreaModelToolStripMenuItem.Available Then
                Return KoreaModel
            ElseIf ToolFrequency60HzJapanModelToolStripMenuItem.Available Then
                Return JapanModel
            ElseIf ToolFrequency60HzNorthAmericaModelToolStripMenuItem.Available Then
                Return NorthAmerica
            End If
        End If
        ' This is reached when no item for the given frequency is available. Callers get an empty
        ' string rather than Nothing.
        Return String.Empty
    End Function

    ''' <summary>
    ''' 移除菜单中的隐藏菜单项
    ''' </summary>
    Private Sub RemoveHiddenMenuItems(ByVal targetMenuItem As ToolStripMenuItem)

        ' Hidden items are collected first and removed afterwards. Removing them inside the For
        ' Each would change DropDownItems while it is being enumerated.
        Dim list As List(Of ToolStripItem) = New List(Of ToolStripItem)
        For Each item As ToolStripItem In targetMenuItem.DropDownItems
            If Not item.Available Then
                list.Add(item)
            End If
        Next
        ' Removal takes the items out of the drop-down's collection. Their Available flags are no
        ' longer consulted by later loops over that menu.
        list.ForEach(Sub(x) targetMenuItem.DropDownItems.Remove(x))
    End Sub
    ''' <summary>
    ''' 改变开发人员模式的可见性
    ''' </summary>
    Private Sub ChangeSecretModeVisible()
        ' When IsSecretMode is false, no menu is changed here.
        If IsSecretMode Then
            ToolLanguageToolStripMenuItem.Available = True

            ToolStripSeparator8.Available = True
            ' The separator is added before the language item, so the separator sits above it at
            ' the end of the Tool menu.
            ToolToolStripMenuItem.DropDownItems.Add(ToolStripSeparator8)

            ToolToolStripMenuItem.DropDownItems.Add(ToolLanguageToolStripMenuItem)
            Dim bms As BmsManager = New BmsManager()
            ' The BACIF entries are shown only when a BACIF entity exists for the main server.
            If Not bms.GetBmsEntity(SystemTypes.BACIF, ServerTypes.MainServer) Is Nothing Then
                ToolTemplateBacIfToolStripMenuItem.Available = True
                ToolImportBacIfToolStripMenuItem.Available = True

                ' ToolTemplateToolStripSeparator1 must be in the Template drop-down. Inserting at
                ' its index puts the BACIF template item just above that separator.
                Dim index As Integer = ToolTemplateToolStripMenuItem.DropDownItems.IndexOf(ToolTemplateToolStripSeparator1)
                ToolTemplateToolStripMenuItem.DropDownItems.Insert(index, ToolTemplateBacIfToolStripMenuItem)

                ' In the Import menu the item is appended at the end, unlike the positioned insert
                ' in the Template menu.
                ToolImportToolStripMenuItem.DropDownItems.Add(ToolImportBacIfToolStripMenuItem)

            End If

        End If
    End Sub


#Region "属性"

#End Region
End Class
