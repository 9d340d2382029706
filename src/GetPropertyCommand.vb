''' <summary>
''' Reads one camera property, or a fixed group of them when the ID is 65535, and stores the values
''' in the model. execute locks the camera UI around the read on legacy models, then sorts failures:
''' a busy code becomes a warning with a False result, and any other error becomes an error
''' notification with True. getProperty handles the group by calling itself per ID. For one ID it
''' asks for size and type, copies the raw data through unmanaged memory, stores it by type and
''' notifies observers with the ID.
''' </summary>
Public Class GetPropertyCommand
    Inherits Command



    ''' <summary>
    ''' A single property ID, or 65535 to read the whole group in getProperty.
    ''' </summary>
    Private propertyID As Integer

    Public Sub New(ByVal model As CameraModel, ByVal propertyID As Integer)
        MyBase.New(model)
        Me.propertyID = propertyID
    End Sub

    Public Overrides Function execute() As Boolean
        Dim err As Integer = EDSDKTypes.EdsError.EDS_ERR_OK
        Dim needRelease As Boolean = False

        ' The lock is taken only on legacy cameras. The UI unlock is sent only if the UI lock
        ' succeeded.
        If (model.isLegacy()) Then
            ' If the lock fails the read is skipped and the lock error is what gets reported.
            err = EDSDK.EdsSendStatusCommand(model.getCameraObject, EDSDKTypes.EdsCameraStatusCommand.kEdsCameraStatusCommand_UILock, 0)
            If (err = EDSDKTypes.EdsError.EDS_ERR_OK) Then
                needRelease = True
            End If

        End If

        'get property value
        If (err = EDSDKTypes.EdsError.EDS_ERR_OK) Then
            err = getProperty(propertyID)
        End If

        If (needRelease) Then
            ' The unlock result is kept only when the camera call itself succeeded.
            Dim errUnlock As Integer = EDSDK.EdsSendStatusCommand(model.getCameraObject, EDSDKTypes.EdsCameraStatusCommand.kEdsCameraStatusCommand_UIUnLock, 0)
            If (err = EDSDKTypes.EdsError.EDS_ERR_OK) Then err = errUnlock

        End If

        ' Only the low 16 bits are compared against the busy code, so a busy error carrying extra
        ' high bits still counts as busy and returns False; every other error returns True after
        ' notifying.
        If (err <> EDSDKTypes.EdsError.EDS_ERR_OK) Then
            'send error to model
            If (err And &HFFFF) = EDSDKTypes.EdsError.EDS_ERR_DEVICE_BUSY Then
                model.notifyObservers(commandName.warn, err)
                Return False
            Else
                model.notifyObservers(commandName.errr, err)

            End If

        End If

        ' Success and non-busy errors both end here with True, so only False means busy.
        Return True
    End Function

    Private Function getProperty(ByVal id As Integer) As Integer
        Dim err As Integer = EDSDKTypes.EdsError.EDS_ERR_OK
        Dim typeid As EDSDKTypes.EdsDataType = EDSDKTypes.EdsDataType.kEdsDataType_Unknown
        Dim data As Int32 = EDSDKTypes.EdsError.EDS_ERR_OK
        Dim size As Integer = 0


        ' 65535 selects the group: each sub-read runs only while err is OK, so the first failure
        ' ends the chain and is returned; each successful sub-read sends its own update
        ' notification.
        If (id = 65535) Then

            'get AE mode, Tv, Av, ISO, image quality, white balance and color temperature
            If (err = EDSDKTypes.EdsError.EDS_ERR_OK) Then
                err = getProperty(EDSDKTypes.PropID.kEdsPropID_AEMode)
            End If

            If (err = EDSDKTypes.EdsError.EDS_ERR_OK) Then
                err = getProperty(EDSDKTypes.PropID.kEdsPropID_Tv)
            End If

            If (err = EDSDKTypes.EdsError.EDS_ERR_OK) Then
                err = getProperty(EDSDKTypes.PropID.kEdsPropID_Av)
            End If

            'ISO
            If (err = EDSDKTypes.EdsError.EDS_ERR_OK) Then
                err = getProperty(&H402)
            End If

            If (err = EDSDKTypes.EdsError.EDS_ERR_OK) Then
                err = getProperty(EDSDKTypes.PropID.kEdsPropID_ImageQuality)
            End If

            If (err = EDSDKTypes.EdsError.EDS_ERR_OK) Then
                err = getProperty(EDSDKTypes.PropID.kEdsPropID_WhiteBalance)
            End If

            If (err = EDSDKTypes.EdsError.EDS_ERR_OK) Then
                err = getProperty(EDSDKTypes.PropID.kEdsPropID_ColorTemperature)
            End If


            Return err
        End If

        'When making Property Acquisition of PTP, size and type must be acquired.
        If (err = EDSDKTypes.EdsError.EDS_ERR_OK) Then
            ' The reported type picks the branch below, and the reported size sets the buffer for
            ' numeric and array reads.
            err = EDSDK.EdsGetPropertySize(model.getCameraObject(), id, 0, typeid, size)
        End If

        If (err = EDSDKTypes.EdsError.EDS_ERR_OK) Then
            If (typeid = EDSDKTypes.EdsDataType.kEdsDataType_UInt32 Or typeid = EDSDKTypes.EdsDataType.kEdsDataType_Int32) Then
                Dim ptrData As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(size)
                err = EDSDK.EdsGetPropertyData(model.getCameraObject(), id, 0, size, ptrData)
                ' Only the first 32-bit value is read out, and the buffer is freed before err is
                ' checked; the model gets the value only on a successful read.
                data = Runtime.InteropServices.Marshal.PtrToStructure(ptrData, GetType(Integer))
                Runtime.InteropServices.Marshal.FreeHGlobal(ptrData)
                If (err = EDSDKTypes.EdsError.EDS_ERR_OK) Then
                    model.setPropertyUInt32(id, data)

                End If
            End If

            If (typeid = EDSDKTypes.EdsDataType.kEdsDataType_String) Then
                Dim ptrData As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(256)
                err = EDSDK.EdsGetPropertyData(model.getCameraObject(), id, 0, size, ptrData)
                ' The text is taken from the buffer as a null-terminated ANSI string.
                Dim s As String = Runtime.InteropServices.Marshal.PtrToStringAnsi(ptrData)
                Runtime.InteropServices.Marshal.FreeHGlobal(ptrData)
                If (err = EDSDKTypes.EdsError.EDS_ERR_OK) Then
                    model.setPropertyString(id, s)

                End If
            End If

            If (typeid = EDSDKTypes.EdsDataType.kEdsDataType_Int32_Array Or typeid = EDSDKTypes.EdsDataType.kEdsDataType_UInt32_Array) Then
                Dim ptrData As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(size)
                err = EDSDK.EdsGetPropertyData(model.getCameraObject(), id, 0, size, ptrData)
                ' For arrays only the first element is kept and stored like a single UInt32; for
                ' example, an array of three values leaves only the first in the model.
                data = Runtime.InteropServices.Marshal.PtrToStructure(ptrData, GetType(Integer))
                Runtime.InteropServices.Marshal.FreeHGlobal(ptrData)
                If (err = EDSDKTypes.EdsError.EDS_ERR_OK) Then
                    model.setPropertyUInt32(id, data)

                End If
            End If


            ' Other types are only logged; err stays OK, so the update notification below still
            ' fires without a stored value.
            If (Not typeid = EDSDKTypes.EdsDataType.kEdsDataType_UInt32 And
                 Not typeid = EDSDKTypes.EdsDataType.kEdsDataType_Int32 And
                 Not typeid = EDSDKTypes.EdsDataType.kEdsDataType_String And
                 Not typeid = EDSDKTypes.EdsDataType.kEdsDataType_Int32_Array And
                 Not typeid = EDSDKTypes.EdsDataType.kEdsDataType_UInt32_Array) Then

                Log("Propiedad " & id & " de tipo no tratado: " & typeid)

            End If

        End If


        If (err = EDSDKTypes.EdsError.EDS_ERR_OK) Then
            model.notifyObservers(commandName.updt, id)
        End If

        Return err
    End Function

    ''' <summary>
    ''' Appends a timestamped line to a fixed file path; any exception from the write is caught and
    ''' ignored, so logging cannot fail the read.
    ''' </summary>
    Private Sub Log(ByVal msg As String)
        Try
            System.IO.File.AppendAllText("C:\MacrofotografiaEx.txt", DateTime.Now & "-> " & msg & vbNewLine)
        Catch ex As Exception

        End Try
    End Sub
End Class
