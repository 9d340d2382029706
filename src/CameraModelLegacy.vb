Public Class CameraModelLegacy
    Inherits CameraModel

    Public Sub New(ByVal camera As IntPtr)
        MyBase.New(camera)
    End Sub

    ''' <summary>
    ''' Commands check this flag and, when it is True, wrap their camera call between the UI lock
    ''' and the UI unlock.
    ''' </summary>
    Public Overrides Function isLegacy() As Boolean
        Return True

    End Function
End Class
