Public Class TakePictureCommand
    Inherits Command
    Dim modoFoto As Integer = 0

    ''' <summary>
    ''' 0 sends TakePicture only. 1 waits 2000 ms and then presses the shutter fully. Any other
    ''' value waits 100 ms before the press.
    ''' </summary>
    Public Sub New(ByVal model As CameraModel, Optional pModoFoto As Integer = 0)
        MyBase.New(model)
        modoFoto = pModoFoto    'introducir que modo de foto toco. Por defecto = 0 . modo 1 = esperar al obturador .
    End Sub

    Public Overrides Function execute() As Boolean
        Dim err As Integer = EDSDKTypes.EdsError.EDS_ERR_OK
        Dim needRelease As Boolean = False

        'Suppression of the shutter button when the menu is displayed on the camera
        'Cannot take a picture when menu is displayed
        'Until the printing of the menu is erased

        If (model.isLegacy()) Then
            err = EDSDK.EdsSendStatusCommand(model.getCameraObject, EDSDKTypes.EdsCameraStatusCommand.kEdsCameraStatusCommand_UILock, 0)
            If (err = EDSDKTypes.EdsError.EDS_ERR_OK) Then
                needRelease = True
            End If

        End If
        '#Take a picture
        If (err = EDSDKTypes.EdsError.EDS_ERR_OK) Then


            If modoFoto = 0 Then    'si es la opcion por defecto
                'obturador automatico
                err = EDSDK.EdsSendCommand(model.getCameraObject(), EDSDKTypes.EdsCameraCommand.kEdsCameraCommand_TakePicture, 0)
            Else
                err = EDSDK.EdsSendCommand(model.getCameraObject(), EDSDKTypes.EdsCameraCommand.kEdsCameraCommand_TakePicture, 0)
                If modoFoto = 1 Then
                    D2XX_Unit_NET.Sleep(2000)
                Else
                    D2XX_Unit_NET.Sleep(100)
                End If

                ' The full press is released to OFF after 100 ms. err keeps only the result of the
                ' OFF command.
                err = EDSDK.EdsSendCommand(model.getCameraObject(), EDSDKTypes.EdsCameraCommand.kEdsCameraCommand_PressShutterButton, EDSDKTypes.EdsShutterButton.kEdsCameraCommand_ShutterButton_Completely)
                D2XX_Unit_NET.Sleep(100)
                err = EDSDK.EdsSendCommand(model.getCameraObject(), EDSDKTypes.EdsCameraCommand.kEdsCameraCommand_PressShutterButton, EDSDKTypes.EdsShutterButton.kEdsCameraCommand_ShutterButton_OFF)
                ' After this reset, later calls to execute on the same instance take the plain
                ' TakePicture path.
                modoFoto = 0    ' vuelvo a modo automatico para la siguientes llamadas
            End If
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
                Return True
            Else
                model.notifyObservers(commandName.errr, err)
            End If
        End If
        Return True
    End Function
End Class
