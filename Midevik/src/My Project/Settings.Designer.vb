Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' The user's settings, kept between starts.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

#Region "My.Settings Auto-Save Functionality"
        Private Shared addedHandler As Boolean

        Private Shared addedHandlerLockObject As New Object

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Shared Sub AutoSaveSettings(sender As Global.System.Object, e As Global.System.EventArgs)
            If My.Application.SaveMySettingsOnExit Then
                My.Settings.Save()
            End If
        End Sub
#End Region

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                If Not addedHandler Then
                    SyncLock addedHandlerLockObject
                        If Not addedHandler Then
                            AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                            addedHandler = True
                        End If
                    End SyncLock
                End If
                Return defaultInstance
            End Get
        End Property

        ''' <summary>
        ''' True once the licence has been accepted.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property UELA_accepted() As Boolean
            Get
                Return CType(Me("UELA_accepted"), Boolean)
            End Get
            Set
                Me("UELA_accepted") = Value
            End Set
        End Property

        ''' <summary>
        ''' True for automatic synchronisation, False for manual reading and writing.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property Automatic() As Boolean
            Get
                Return CType(Me("Automatic"), Boolean)
            End Get
            Set
                Me("Automatic") = Value
            End Set
        End Property

        ''' <summary>
        ''' The chip type the views were last built for; -1 is cm_chipType.no_chip.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("-1")>
        Public Property Model() As Integer
            Get
                Return CType(Me("Model"), Integer)
            End Get
            Set
                Me("Model") = Value
            End Set
        End Property
    End Class
End Namespace

Namespace My

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>
        Friend ReadOnly Property Settings() As Global.Midevik.My.MySettings
            Get
                Return Global.Midevik.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
