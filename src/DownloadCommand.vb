Imports System.IO

''' <summary>
''' Downloads the picture the camera asks to transfer into the temp folder as
''' MacroTmp{frmPrincipal.numFotoPrevia}.jpg, the file frmPrincipal.update opens for cplt.
''' </summary>
Public Class DownloadCommand
    Inherits Command

    Private dirItem As IntPtr

    Public Sub New(ByVal model As CameraModel, ByVal dirItem As IntPtr)
        MyBase.New(model)
        Me.dirItem = dirItem
    End Sub

    ''' <summary>
    ''' Each SDK step runs only while err is OK, so err holds the first failure. A busy result
    ''' returns False, so CameraController retries after 100 ms with dirItem still held. Any other
    ''' outcome releases dirItem and returns True.
    ''' </summary>
    Public Overrides Function execute() As Boolean
        Dim err As Integer = EDSDKTypes.EdsError.EDS_ERR_OK
        Dim stream As IntPtr = IntPtr.Zero
        Dim dirItemInfo As EDSDKTypes.EdsDirectoryItemInfo = Nothing

        err = EDSDK.EdsGetDirectoryItemInfo(dirItem, dirItemInfo)

        If (err = EDSDKTypes.EdsError.EDS_ERR_OK) Then
            ' The name uses frmPrincipal.numFotoPrevia as it stands; update advances that counter
            ' after handling cplt, so a value of 3 writes MacroTmp3.jpg.
            Dim fichero As String = Path.GetTempPath() + "MacroTmp" + frmPrincipal.numFotoPrevia.ToString + ".jpg"
            err = EDSDK.EdsCreateFileStream(fichero, EDSDKTypes.EdsConstants.kEdsFileCreateDisposition_CreateAlways, EDSDKTypes.EdsConstants.kEdsAccess_ReadWrite, stream)
        End If

        If (err = EDSDKTypes.EdsError.EDS_ERR_OK) Then
            err = EDSDK.EdsDownload(dirItem, dirItemInfo.Size, stream)
        End If

        If (err = EDSDKTypes.EdsError.EDS_ERR_OK) Then
            err = EDSDK.EdsDownloadComplete(dirItem)
        End If

        ' The stream is released before the busy check, so a retry opens the file anew.
        If stream <> IntPtr.Zero Then EDSDK.EdsRelease(stream)

        If (err = EDSDKTypes.EdsError.EDS_ERR_DEVICE_BUSY) Then
            model.notifyObservers(commandName.warn, err)
            Return False
        End If

        EDSDK.EdsRelease(dirItem)

        If (err <> EDSDKTypes.EdsError.EDS_ERR_OK) Then
            model.notifyObservers(commandName.errr, err)
            Return True
        End If

        ' A preview does not use up a photo number.
        If Not frmPrincipal.bFotoPrevia Then model.numFoto += 1

        ' cplt is sent only after the count changes, so update reads the new numFoto and saves the
        ' photo as numFoto - 1.
        model.notifyObservers(commandName.cplt, 0)
        Return True
    End Function

End Class
