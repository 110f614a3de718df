' Builds a Windows Forms user control whose whole surface is a single ElementHost, which lets a
' WPF element be shown inside a Forms control. InitializeComponent creates that host with no
' child, so it shows nothing until a WPF element is assigned. The shared Register and Unregister
' methods pass the control's type to ComRegistration when the assembly is registered or
' unregistered for COM. The class also declares state fields and public events for the control's
' container.
Imports ACCTivate.Utilities.PopupDialog
Imports ACCTivateApp
Imports ACCTivateApp.ACCTivateAppInterfaces.DataPresentationTypes
Imports ACCTivateApp.ACCTivate
Imports System.Windows
Imports ACCTivateApp.ACCTivateAppInterfaces

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class DataPresentation
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally ensures the base control is still disposed even if disposing the component
        ' container throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ElementHost = New System.Windows.Forms.Integration.ElementHost()
        Me.SuspendLayout()
        '
        'ElementHost
        '
        Me.ElementHost.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ElementHost.Location = New System.Drawing.Point(0, 0)
        Me.ElementHost.Name = "ElementHost"
        Me.ElementHost.Size = New System.Drawing.Size(946, 521)
        Me.ElementHost.TabIndex = 0
        Me.ElementHost.Text = "ElementHost1"
        Me.ElementHost.Child = Nothing
        '
        'DataPresentation
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(16.0!, 31.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ElementHost)
        Me.Name = "DataPresentation"
        Me.Size = New System.Drawing.Size(946, 521)
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' The host is docked to Fill, so it resizes with the control. Its Child starts as Nothing.
    ''' </summary>
    Friend WithEvents ElementHost As System.Windows.Forms.Integration.ElementHost

    Private m_User As User
    Private m_PresentationElement As DataPresentationFrame
    Private _showOnLoadFrame As DataPresentationTypes
    Private _showOnLoadDetail As Object
    Private _LastException As System.Exception

    Private _SkinBackgroundColor As System.Drawing.Color
    Private _SkinForegroundColor As System.Drawing.Color


    Public Const ClassId As [String] = "acb03dab-e30f-4164-8d7d-afdfe7954d03"
    Public Const InterfaceId As [String] = "6d6e5aef-af90-4bc9-8f42-c77a899e8132"
    Public Const EventsId As [String] = "d36bed0f-3d2b-4a2d-bc26-dbbe677c538b"

    ''' <summary>
    ''' The ComRegisterFunction attribute makes COM registration tools such as RegAsm call this
    ''' method with the type being registered. EditorBrowsable Never hides it from IntelliSense.
    ''' </summary>
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.Runtime.InteropServices.ComRegisterFunction()> _
    Private Shared Sub Register(ByVal t As System.Type)
        ComRegistration.RegisterControl(t)
    End Sub

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.Runtime.InteropServices.ComUnregisterFunction()> _
    Private Shared Sub Unregister(ByVal t As System.Type)
        ComRegistration.UnregisterControl(t)
    End Sub

    Public Event Exception As ExceptionEventHandler
    Public Event FrameLoaded As FrameLoadedEventHandler
    Public Event OpenFilter As OpenFilterEventHandler
    Public Event NewItem As NewItemEventHandler
    Public Event DisplayMap As DisplayMapEventHandler
    Public Event OpenBrowser As OpenBrowserEventHandler
    Public Event EditNote As EditNoteEventHandler
    Public Event NewNote As NewNoteEventHandler
    Public Event EditPicklist As EditPicklistEventHandler
    Public Event SetCaption As SetCaptionEventHandler
    Public Event SendEmail As SendEmailEventHandler
    Public Event EditEmail As EditEmailEventHandler

End Class
