' A base Windows Forms user control that holds three objects assigned by its host, raises an
' Edited event, and leaves Initialize, Check and Execute as empty overridable steps for derived
' controls.
Imports Midarel.SFC.Entity
Imports Midarel.Entity
Imports PSC.Framework.UI.Forms.Control

Namespace UI.Forms.Control

Public Class AbstractMailSettingControl
    Inherits System.Windows.Forms.UserControl

#Region "Properties"
    Private _SystemDefault As SystemModelDefault

    ''' <summary>
    ''' Browsable(False) hides this property from the designer's property grid, so it is assigned in
    ''' code rather than at design time; the same applies to Settings and MessageManager.
    ''' </summary>
    <Global.System.ComponentModel.Browsable(False)> _
    Public Property SystemDefault() As SystemModelDefault
        Get
            Return _SystemDefault
        End Get
        Set(ByVal value As SystemModelDefault)
            _SystemDefault = value
        End Set
    End Property

    Private _Settings As Settings

    <Global.System.ComponentModel.Browsable(False)> _
    Public Property Settings() As Settings
        Get
            Return _Settings
        End Get
        Set(ByVal value As Settings)
            _Settings = value
        End Set
    End Property

    Private _MessageManager As MessageManager

    <Global.System.ComponentModel.Browsable(False)> _
    Public Property MessageManager() As MessageManager
        Get
            Return _MessageManager
        End Get
        Set(ByVal value As MessageManager)
            _MessageManager = value
        End Set
    End Property
#End Region

#Region "Events"
    Public Event Edited As EventHandler

#Region "Event Raiser"
    ''' <summary>
    ''' An override that skips this base call stops Edited from reaching any handler.
    ''' </summary>
    Protected Overridable Sub OnEdited(ByVal e As EventArgs)
        RaiseEvent Edited(Me, e)
    End Sub

#End Region
#End Region

#Region "Methods"
    ''' <summary>
    ''' Empty here, so a derived control that does not override it does nothing when called; Check
    ''' and Execute behave the same, and this class enforces no call order.
    ''' </summary>
    Public Overridable Sub Initialize()

    End Sub

    Public Overridable Sub Check()

    End Sub

    Public Overridable Sub Execute()

    End Sub
#End Region

End Class


End Namespace
