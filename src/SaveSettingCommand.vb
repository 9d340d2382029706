''' <summary>
''' Sets the camera's SaveTo property to the value given in the constructor.
''' </summary>
Public Class SaveSettingCommand
    Inherits Command
    Dim saveTo As EDSDKTypes.EdsSaveTo

    Public Sub New(ByVal model As CameraModel, ByVal saveTo As EDSDKTypes.EdsSaveTo)
        MyBase.New(model)
        Me.saveTo = saveTo
    End Sub

    Public Overrides Function execute() As Boolean
        Dim err As Integer = EDSDKTypes.EdsError.EDS_ERR_OK
        Dim needRelease As Boolean = False


        ' On legacy cameras the write is wrapped in the UI lock and, only if that succeeded, the
        ' UI unlock.
        If (model.isLegacy()) Then
            err = EDSDK.EdsSendStatusCommand(model.getCameraObject, EDSDKTypes.EdsCameraStatusCommand.kEdsCameraStatusCommand_UILock, 0)
            If (err = EDSDKTypes.EdsError.EDS_ERR_OK) Then
                needRelease = True
            End If
        End If

        'Set where pictures are saved.
        If (err = EDSDKTypes.EdsError.EDS_ERR_OK) Then
            err = EDSDK.EdsSetPropertyData(model.getCameraObject(), EDSDKTypes.PropID.kEdsPropID_SaveTo, 0, Runtime.InteropServices.Marshal.SizeOf(saveTo), saveTo)
        End If

        If (needRelease) Then
            ' The unlock result is kept only when the camera call itself succeeded.
            Dim errUnlock As Integer = EDSDK.EdsSendStatusCommand(model.getCameraObject, EDSDKTypes.EdsCameraStatusCommand.kEdsCameraStatusCommand_UIUnLock, 0)
            If (err = EDSDKTypes.EdsError.EDS_ERR_OK) Then err = errUnlock

        End If

        If (err <> EDSDKTypes.EdsError.EDS_ERR_OK) Then
            'send error to model
            If (err = EDSDKTypes.EdsError.EDS_ERR_DEVICE_BUSY) Then
                model.notifyObservers(commandName.warn, err)
                System.Threading.Thread.Sleep(500)
                Return False
            Else
                model.notifyObservers(commandName.errr, err)
            End If
        End If
        Return True
    End Function
End Class
