Public Class CloseSessionCommand
    Inherits Command
    Public Sub New(ByVal inModel As CameraModel)
        MyBase.New(inModel)
    End Sub

    ''' <summary>
    ''' A failure to close is only sent to observers as errr, and execute still returns True.
    ''' </summary>
    Public Overrides Function execute() As Boolean
        Dim err = 0


        err = EDSDK.EdsCloseSession(model.getCameraObject())

        If err <> 0 Then model.notifyObservers(commandName.errr, err)

        Return True
    End Function
End Class
