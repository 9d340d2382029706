Imports System.Threading

''' <summary>
''' Carries out the camera commands one after another on its own thread, in the order they are
''' asked for. A command that returns False (camera busy) is tried again.
''' </summary>
Public Class CameraController

    Private model As CameraModel
    Private commands As New Queue(Of Command)
    Private worker As Thread
    Private running As Boolean = False

    Public Sub setCameraModel(ByVal model As CameraModel)
        Me.model = model
    End Sub

    ''' <summary>
    ''' Opens the session and starts carrying out commands.
    ''' </summary>
    Public Sub run()
        running = True
        worker = New Thread(AddressOf processCommands)
        worker.IsBackground = True
        worker.Start()
        postCommand(New OpenSessionCommand(model))
    End Sub

    ''' <summary>
    ''' "takepicture" (param: the shot mode), "set" (param: property ID, value), "get" and
    ''' "getdesc" (param: property ID), "download" (param: the directory item) and "close", which
    ''' waits until the session is closed.
    ''' </summary>
    Public Sub actionPerformed(ByVal command As String, Optional ByVal param As Object = Nothing, Optional ByVal value As Integer = 0)
        Select Case command
            Case "takepicture"
                postCommand(New TakePictureCommand(model, CInt(param)))
            Case "set"
                postCommand(New SetPropertyCommand(model, CInt(param), value))
            Case "get"
                postCommand(New GetPropertyCommand(model, CInt(param)))
            Case "getdesc"
                postCommand(New GetPropertyDescCommand(model, CInt(param)))
            Case "download"
                postCommand(New DownloadCommand(model, CType(param, IntPtr)))
            Case "close"
                postCommand(New CloseSessionCommand(model))
                SyncLock commands
                    running = False
                    Monitor.PulseAll(commands)
                End SyncLock
                If worker IsNot Nothing Then worker.Join(10000)
        End Select
    End Sub

    Private Sub postCommand(ByVal cmd As Command)
        SyncLock commands
            commands.Enqueue(cmd)
            Monitor.PulseAll(commands)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Runs until "close", after the commands already asked for.
    ''' </summary>
    Private Sub processCommands()
        Do
            Dim cmd As Command
            SyncLock commands
                Do While commands.Count = 0
                    If Not running Then Exit Sub
                    Monitor.Wait(commands)
                Loop
                cmd = commands.Dequeue()
            End SyncLock
            Try
                Do Until cmd.execute()
                    Thread.Sleep(100)
                Loop
            Catch ex As Exception
                model.notifyObservers(commandName.errr, 0)
            End Try
        Loop
    End Sub

End Class
