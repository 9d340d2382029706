''' <summary>
''' Reads the allowed values of one property into the model. ID 65535 reads a fixed set instead, and
''' observers get upls for each property read.
''' </summary>
Public Class GetPropertyDescCommand
    Inherits Command

    Private propertyID As Integer

    Public Sub New(ByVal model As CameraModel, ByVal propertyID As Integer)
        MyBase.New(model)
        Me.propertyID = propertyID
    End Sub


    Public Overrides Function execute() As Boolean
        Dim err As Integer = EDSDKTypes.EdsError.EDS_ERR_OK
        Dim needRelease As Boolean = False

        ' As with property reads, legacy cameras are locked with the UI lock and unlocked only
        ' if the lock succeeded.
        If (model.isLegacy()) Then
            err = EDSDK.EdsSendStatusCommand(model.getCameraObject, EDSDKTypes.EdsCameraStatusCommand.kEdsCameraStatusCommand_UILock, 0)
            If (err = EDSDKTypes.EdsError.EDS_ERR_OK) Then
                needRelease = True
            End If

        End If

        'get property value
        If (err = EDSDKTypes.EdsError.EDS_ERR_OK) Then

            err = getPropertyDesc(propertyID)
        End If

        If (needRelease) Then
            ' The unlock result is kept only when the camera call itself succeeded.
            Dim errUnlock As Integer = EDSDK.EdsSendStatusCommand(model.getCameraObject, EDSDKTypes.EdsCameraStatusCommand.kEdsCameraStatusCommand_UIUnLock, 0)
            If (err = EDSDKTypes.EdsError.EDS_ERR_OK) Then err = errUnlock

        End If

        If (err <> EDSDKTypes.EdsError.EDS_ERR_OK) Then
            'send error to model
            If (err And &HFFFF) = EDSDKTypes.EdsError.EDS_ERR_DEVICE_BUSY Then
                model.notifyObservers(commandName.warn, err)
                Return False
            Else
                model.notifyObservers(commandName.errr, err)

            End If

        End If

        Return True
    End Function

    Private Function getPropertyDesc(ByVal id As Integer) As Integer
        Dim err As Integer = EDSDKTypes.EdsError.EDS_ERR_OK
        Dim propDesc As EDSDKTypes.EdsPropertyDesc = New EDSDKTypes.EdsPropertyDesc


        ' Image quality is not part of this batch. The first failing property stops the rest.
        If (id = 65535) Then

            'Get the value that can be set by obtaining the Availabe value of the property
            'AE mode
            If (err = EDSDKTypes.EdsError.EDS_ERR_OK) Then
                err = getPropertyDesc(EDSDKTypes.PropID.kEdsPropID_AEMode)
            End If

            'Tv
            If (err = EDSDKTypes.EdsError.EDS_ERR_OK) Then
                err = getPropertyDesc(EDSDKTypes.PropID.kEdsPropID_Tv)
            End If

            'Av
            If (err = EDSDKTypes.EdsError.EDS_ERR_OK) Then
                err = getPropertyDesc(EDSDKTypes.PropID.kEdsPropID_Av)
            End If

            'Iso
            If (err = EDSDKTypes.EdsError.EDS_ERR_OK) Then
                err = getPropertyDesc(&H402)
            End If

            'White Balance
            If (err = EDSDKTypes.EdsError.EDS_ERR_OK) Then
                err = getPropertyDesc(EDSDKTypes.PropID.kEdsPropID_WhiteBalance)
            End If

            'Color Temperature
            If (err = EDSDKTypes.EdsError.EDS_ERR_OK) Then
                err = getPropertyDesc(EDSDKTypes.PropID.kEdsPropID_ColorTemperature)
            End If

            Return err
        End If

        'Acquisition of the property Desc
        If (err = EDSDKTypes.EdsError.EDS_ERR_OK) Then
            ' The SDK fills propDesc, and the model stores it only when the call succeeds.
            err = EDSDK.EdsGetPropertyDesc(model.getCameraObject(), id, propDesc)
        End If

        If (err = EDSDKTypes.EdsError.EDS_ERR_OK) Then
            model.setPropertyDesc(id, propDesc)

        End If

        If (err = EDSDKTypes.EdsError.EDS_ERR_OK) Then
            model.notifyObservers(commandName.upls, id)
        End If

        Return err
    End Function
End Class
