''' <summary>
''' Closes the session on the model's camera object, reports any non-OK result to observers as an
''' error, and always returns True.
''' </summary>
Public Class CloseSessionCommand
    Inherits Command
    Public Sub New(ByVal inModel As CameraModel)
        MyBase.New(inModel)
    End Sub

    Public Overrides Function execute() As Boolean
        Dim err As Integer = EDSDKTypes.EdsError.EDS_ERR_OK


        err = EDSDK.EdsCloseSession(model.getCameraObject())

        If err <> EDSDKTypes.EdsError.EDS_ERR_OK Then model.notifyObservers(commandName.errr, err)

        Return True
    End Function
End Class
