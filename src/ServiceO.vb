Imports System.ServiceProcess

''' <summary>
''' Runs as a Windows service and logs each state change to its own event log.
''' </summary>
Public Class ServiceO
    Inherits System.ServiceProcess.ServiceBase
    Friend WithEvents EventLog1 As System.Diagnostics.EventLog

    Public Sub New()
        MyBase.New()

        ' This call is required by the Component Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If Not System.Diagnostics.EventLog.SourceExists("ServiceOne") Then
            ' Registering a source needs administrative rights and must happen before the first
            ' write.
            System.Diagnostics.EventLog.CreateEventSource("ServiceOne", "ServiceOneLog")
        End If
        ' These names must match the registration above, or writes can fail.
        EventLog1.Source = "ServiceOne"
        EventLog1.Log = "ServiceOneLog"

    End Sub

    ' The main entry point for the process
    Overloads Shared Sub Main()
        Dim ServicesToRun() As System.ServiceProcess.ServiceBase

        ' More than one user Service may run within the same process. To add
        ' another service to this process, add a second service object to the array.
        ServicesToRun = New System.ServiceProcess.ServiceBase() {New ServiceO}

        ' Blocks until every service in the array has stopped, and only works when the service
        ' control manager starts the process.
        System.ServiceProcess.ServiceBase.Run(ServicesToRun)
    End Sub

    ' Required by the Component Designer
    Private components As System.ComponentModel.Container

    ' NOTE: The following procedure is required by the Component Designer
    ' It can be modified using the Component Designer.  
    ' Do not modify it using the code editor.
    Private Sub InitializeComponent()
        ' 
        ' EventLog1
        ' 
        Me.EventLog1 = New System.Diagnostics.EventLog()
        CType(Me.EventLog1, System.ComponentModel.ISupportInitialize).BeginInit()
        ' 
        ' ServiceO
        ' 
        Me.CanPauseAndContinue = True
        Me.ServiceName = "ServiceO"
        CType(Me.EventLog1, System.ComponentModel.ISupportInitialize).EndInit()

    End Sub

    ' Dispose of resources created by the designer
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If

        MyBase.Dispose(Disposing)
    End Sub


    ' Runs when the service is started.
    Protected Overrides Sub OnStart(ByVal args() As String)
        ' Output is written to the EventLog.
        Me.EventLog1.WriteEntry("ServiceOne is starting")
    End Sub

    ' The program works in the background, unlike console applications,
    ' so the event log is used to report what the service does.
    Protected Overrides Sub OnStop()
        Me.EventLog1.WriteEntry("ServiceOne is stopping")
    End Sub

    ''' <summary>
    ''' Pause and continue reach this service only because CanPauseAndContinue is True.
    ''' </summary>
    Protected Overrides Sub OnPause()
        Me.EventLog1.WriteEntry("ServiceOne is pausing")
    End Sub

    Protected Overrides Sub OnContinue()
        Me.EventLog1.WriteEntry("ServiceOne is continuing")
    End Sub

End Class
