''' <summary>
''' The camera's event handlers. Each request goes through the controller's queue.
''' </summary>
Public Class CameraEventListener

    ''' <summary>
    ''' Property and description changes are only queued as "get" and "getdesc" requests. The camera
    ''' is read later on the controller's worker thread, and every other property event falls
    ''' through to OK.
    ''' </summary>
    Public Shared Function handlePropertyEvent(ByVal inEvent As Integer, ByVal inPropertyID As Integer, ByVal inParam As Integer, ByVal inContext As IntPtr) As Integer
        Select Case inEvent
            Case EDSDKTypes.EdsConstants.kEdsPropertyEvent_PropertyChanged
                frmPrincipal.controller.actionPerformed("get", inPropertyID)
            Case EDSDKTypes.EdsConstants.kEdsPropertyEvent_PropertyDescChanged
                frmPrincipal.controller.actionPerformed("getdesc", inPropertyID)
        End Select
        Return EDSDKErrors.EDS_ERR_OK
    End Function

    ''' <summary>
    ''' A transfer request hands inRef to DownloadCommand, which releases it once the download ends
    ''' (not on a busy retry). Any other object event with a non-null reference is released here.
    ''' </summary>
    Public Shared Function handleObjectEvent(ByVal inEvent As Integer, ByVal inRef As IntPtr, ByVal inContext As IntPtr) As Integer
        If inEvent = EDSDKTypes.EdsConstants.kEdsObjectEvent_DirItemRequestTransfer Then
            frmPrincipal.controller.actionPerformed("download", inRef)
        ElseIf inRef <> IntPtr.Zero Then
            EDSDK.EdsRelease(inRef)
        End If
        Return EDSDKErrors.EDS_ERR_OK
    End Function

    Public Shared Function handleStateEvent(ByVal inEvent As Integer, ByVal inParameter As Integer, ByVal inContext As IntPtr) As Integer
        Return EDSDKErrors.EDS_ERR_OK
    End Function

End Class
