''' <summary>
''' Holds the camera handle and the last values and allowed values read from it.
''' </summary>
Public Class CameraModel
    Inherits Observable

    Private camera As IntPtr
    Private propertiesUInt32 As New Hashtable
    Private propertiesString As New Hashtable
    Private propertiesDesc As New Hashtable

    ''' <summary>
    ''' Number of the next photo. It starts at the configured next number, or after the last photo
    ''' of an earlier camera session, and goes up by one for each downloaded photo that is not a
    ''' preview.
    ''' </summary>
    Public numFoto As Integer

    ''' <summary>
    ''' The model of the last camera session in this run, kept after a disconnect or a failed connect.
    ''' </summary>
    Friend Shared anterior As CameraModel

    Public Sub New(ByVal camera As IntPtr)
        Me.camera = camera
        numFoto = frmPrincipal.cfg.NumFoto
        ' A camera connected again in the same run goes on after the photos of the last session.
        If anterior IsNot Nothing Then numFoto = Math.Max(numFoto, anterior.numFoto)
        anterior = Me
    End Sub

    Public Function getCameraObject() As IntPtr
        Return camera
    End Function

    Public Overridable Function isLegacy() As Boolean
        Return False
    End Function

    Public Sub setPropertyUInt32(ByVal propertyID As Integer, ByVal value As Integer)
        SyncLock propertiesUInt32
            propertiesUInt32(propertyID) = value
        End SyncLock
    End Sub

    Public Function getPropertyUInt32(ByVal propertyID As Integer) As Integer
        SyncLock propertiesUInt32
            If propertiesUInt32.ContainsKey(propertyID) Then Return propertiesUInt32(propertyID)
        End SyncLock
        Return -1
    End Function

    Public Sub setPropertyString(ByVal propertyID As Integer, ByVal value As String)
        SyncLock propertiesString
            propertiesString(propertyID) = value
        End SyncLock
    End Sub

    Public Sub setPropertyDesc(ByVal propertyID As Integer, ByVal desc As EDSDKTypes.EdsPropertyDesc)
        SyncLock propertiesDesc
            propertiesDesc(propertyID) = desc
        End SyncLock
    End Sub

    Public Function getPropertyDesc(ByVal propertyID As Integer) As EDSDKTypes.EdsPropertyDesc
        SyncLock propertiesDesc
            If propertiesDesc.ContainsKey(propertyID) Then Return propertiesDesc(propertyID)
        End SyncLock
        Return New EDSDKTypes.EdsPropertyDesc
    End Function

End Class
