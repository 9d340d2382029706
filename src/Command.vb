''' <summary>
''' Holds the camera model; execute, unless overridden, returns False.
''' </summary>
Public Class Command


    Protected model As CameraModel

    Public Sub New(ByVal model As CameraModel)
        Me.model = model
    End Sub


    Public Overridable Function execute() As Boolean

    End Function

End Class
