Public Class OpenSessionCommand
    Inherits Command

    Public Sub New(ByVal model As CameraModel)
        MyBase.New(model)
    End Sub


    ''' <summary>
    ''' Always returns True. An err other than zero is sent to observers.
    ''' </summary>
    Public Overrides Function execute() As Boolean
        Dim err As Integer = EDSDKTypes.EdsError.EDS_ERR_OK
        Dim needRelease As Boolean = False


        'Open session with the camera.
        err = EDSDK.EdsOpenSession(model.getCameraObject())

        If (model.isLegacy()) Then

            'Save pictures to the host
            If (err = EDSDKTypes.EdsError.EDS_ERR_OK) Then
                Dim saveTo As Integer = EDSDKTypes.EdsSaveTo.kEdsSaveTo_Host
                err = EDSDK.EdsSetPropertyData(model.getCameraObject(), EDSDKTypes.PropID.kEdsPropID_SaveTo, 0, System.Runtime.InteropServices.Marshal.SizeOf(saveTo), saveTo)
            End If

            ' On legacy cameras, current values and allowed values are read straight after
            ' opening, even if setting SaveTo failed. Their results are not checked here.
            Dim cmdGet As GetPropertyCommand = New GetPropertyCommand(model, 65535)
            cmdGet.execute()

            Dim cmdGetDesc As GetPropertyDescCommand = New GetPropertyDescCommand(model, 65535)
            cmdGetDesc.execute()

        Else

            'Save pictures to the host
            If (err = EDSDKTypes.EdsError.EDS_ERR_OK) Then
                Dim saveTo As Integer = EDSDKTypes.EdsSaveTo.kEdsSaveTo_Host
                err = EDSDK.EdsSetPropertyData(model.getCameraObject(), EDSDKTypes.PropID.kEdsPropID_SaveTo, 0, System.Runtime.InteropServices.Marshal.SizeOf(saveTo), saveTo)
            End If
            If (err = EDSDKTypes.EdsError.EDS_ERR_OK) Then
                ' The UI lock is taken only after SaveTo succeeds, and needRelease records that it
                ' was taken.
                err = EDSDK.EdsSendStatusCommand(model.getCameraObject(), EDSDKTypes.EdsCameraStatusCommand.kEdsCameraStatusCommand_UILock, 0)
            End If
            If (err = EDSDKTypes.EdsError.EDS_ERR_OK) Then
                needRelease = True
            End If

            If (err = EDSDKTypes.EdsError.EDS_ERR_OK) Then
                Dim capacity As EDSDKTypes.EdsCapacity = New EDSDKTypes.EdsCapacity

                'Substitute 2GB for freeclusters since calculation cannot be done if the maximum value(0x7fffffff) is set in the camera
                capacity.numberOfFreeClusters = &H7FFFFFFF
                'The free card's sector size is some bytes(normally:512Byte).
                capacity.bytesPerSector = &H1000
                ' The camera is told the product of the two fields: 0x7FFFFFFF × 4096 bytes, about
                ' 8 TiB.
                capacity.reset = True
                'Notify the camera of free space considering the computer.
                err = EDSDK.EdsSetCapacity(model.getCameraObject(), capacity)
            End If

            If (needRelease) Then
                ' The unlock result is ignored, so err keeps the outcome of the capacity and setup
                ' steps.
                EDSDK.EdsSendStatusCommand(model.getCameraObject(), EDSDKTypes.EdsCameraStatusCommand.kEdsCameraStatusCommand_UIUnLock, 0)


            End If

        End If

        If (err <> EDSDKTypes.EdsError.EDS_ERR_OK) Then
            model.notifyObservers(commandName.errr, err)
        End If

        Return True
    End Function
End Class
