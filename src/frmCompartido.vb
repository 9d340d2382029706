''' <summary>
''' Values shared by the forms: the engine types (cfg.EngineType) and the live view modes
''' (cfg.LiveViewModo).
''' </summary>
Public Class frmCompartido

    Public Enum StackShotModel
        Canon_TC80N3_controller = 1
        Tinker30_and_T90 = 2
        Canon_RC6 = 3
        StackShot = 4
    End Enum

    Public Enum LiveViewMode
        Magnifier = 1
    End Enum

End Class
