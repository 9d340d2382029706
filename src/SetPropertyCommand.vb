''' <summary>
''' Writes one integer property. The size sent is always the size of an Integer, four bytes.
''' </summary>
Public Class SetPropertyCommand
    Inherits Command


    Private propertyID As Integer
    Private data As Integer


    Public Sub New(ByVal model As CameraModel, ByVal propertyID As Integer, ByVal data As Integer)
        MyBase.New(model)
        Me.propertyID = propertyID
        Me.data = data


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

        'set property value
        If (err = EDSDKTypes.EdsError.EDS_ERR_OK) Then
            err = EDSDK.EdsSetPropertyData(model.getCameraObject(), propertyID, 0,
                                           System.Runtime.InteropServices.Marshal.SizeOf(data), data)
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
                Return False
            Else
                model.notifyObservers(commandName.errr, err)
            End If

        End If
        Return True
    End Function
End Class
