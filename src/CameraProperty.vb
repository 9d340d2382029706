''' <summary>
''' The text shown for each value of the camera properties that have a combo, keyed by property
''' ID. The values are those of the EDSDK.
''' </summary>
Public Class CameraProperty

    ''' <summary>
    ''' Maps a property ID to a Hashtable of raw camera value to display text. UpdateProperty reads
    ''' one entry for the current value, and UpdatePropertyDesc keeps only the allowed values that
    ''' have an entry, so a value missing here never appears in a combo. Looking up an absent key
    ''' returns Nothing rather than throwing.
    ''' </summary>
    Public Shared g_PropList As New Hashtable

    ''' <summary>
    ''' Runs once, before g_PropList is first used. Hashtable.Add throws on a repeated key, so each
    ''' property ID, and each value within one table, must be distinct or the type fails to
    ''' initialize.
    ''' </summary>
    Shared Sub New()
        g_PropList.Add(EDSDKTypes.PropID.kEdsPropID_AEMode, Tabla(0, "P", 1, "Tv", 2, "Av", 3, "M", 4, "Bulb", 5, "A-DEP", 6, "DEP", 7, "Personalizado",
                                   8, "Bloqueo", 9, "Automático", 10, "Retrato nocturno", 11, "Deportes", 12, "Retrato",
                                   13, "Paisaje", 14, "Primer plano", 15, "Sin flash", 19, "Automático creativo"))
        ' IDs 1026, 1027 and 1031 are the same keys frmPrincipal registers in m_cmbTbl and tests
        ' in UpdateProperty and the SelectionChangeCommitted handlers, so a change to one must be
        ' matched in the others.
        g_PropList.Add(1026, Tabla(0, "Auto", &H40, "50", &H48, "100", &H4B, "125", &H4D, "160", &H50, "200", &H53, "250",
                                   &H55, "320", &H58, "400", &H5B, "500", &H5D, "640", &H60, "800", &H63, "1000",
                                   &H65, "1250", &H68, "1600", &H70, "3200", &H78, "6400", &H80, "12800"))
        g_PropList.Add(1027, Tabla(1, "Puntual", 3, "Evaluativa", 4, "Parcial", 5, "Promediada con preponderancia central"))
        ' Several raw values share one text, e.g. &HC and &HD both show "1.2". The combo then
        ' lists that text twice, and the index-aligned Tag list still tells the two values apart.
        g_PropList.Add(EDSDKTypes.PropID.kEdsPropID_Av, Tabla(&H8, "1", &HB, "1.1", &HC, "1.2", &HD, "1.2", &H10, "1.4", &H13, "1.6", &H14, "1.8",
                                   &H15, "1.8", &H18, "2", &H1B, "2.2", &H1C, "2.5", &H1D, "2.5", &H20, "2.8", &H23, "3.2",
                                   &H24, "3.5", &H25, "3.5", &H28, "4", &H2B, "4.5", &H2C, "4.5", &H2D, "5.0", &H30, "5.6",
                                   &H33, "6.3", &H34, "6.7", &H35, "7.1", &H38, "8", &H3B, "9", &H3C, "9.5", &H3D, "10",
                                   &H40, "11", &H43, "13", &H44, "13", &H45, "14", &H48, "16", &H4B, "18", &H4C, "19",
                                   &H4D, "20", &H50, "22", &H53, "25", &H54, "27", &H55, "29", &H58, "32"))
        g_PropList.Add(EDSDKTypes.PropID.kEdsPropID_Tv, Tabla(&HC, "Bulb", &H10, "30s", &H13, "25s", &H14, "20s", &H15, "20s", &H18, "15s", &H1B, "13s",
                                   &H1C, "10s", &H1D, "10s", &H20, "8s", &H23, "6s", &H24, "6s", &H25, "5s", &H28, "4s",
                                   &H2B, "3.2s", &H2C, "3s", &H2D, "2.5s", &H30, "2s", &H33, "1.6s", &H34, "1.5s", &H35, "1.3s",
                                   &H38, "1s", &H3B, "0.8s", &H3C, "0.7s", &H3D, "0.6s", &H40, "0.5s", &H43, "0.4s",
                                   &H44, "0.3s", &H45, "0.3s", &H48, "1/4", &H4B, "1/5", &H4C, "1/6", &H4D, "1/6",
                                   &H50, "1/8", &H53, "1/10", &H54, "1/10", &H55, "1/13", &H58, "1/15", &H5B, "1/20",
                                   &H5C, "1/20", &H5D, "1/25", &H60, "1/30", &H63, "1/40", &H64, "1/45", &H65, "1/50",
                                   &H68, "1/60", &H6B, "1/80", &H6C, "1/90", &H6D, "1/100", &H70, "1/125", &H73, "1/160",
                                   &H74, "1/180", &H75, "1/200", &H78, "1/250", &H7B, "1/320", &H7C, "1/350", &H7D, "1/400",
                                   &H80, "1/500", &H83, "1/640", &H84, "1/750", &H85, "1/800", &H88, "1/1000",
                                   &H8B, "1/1250", &H8C, "1/1500", &H8D, "1/1600", &H90, "1/2000", &H93, "1/2500",
                                   &H94, "1/3000", &H95, "1/3200", &H98, "1/4000", &H9B, "1/5000", &H9C, "1/6000",
                                   &H9D, "1/6400", &HA0, "1/8000"))
        ' Entries are written in display order, but a Hashtable keeps no order. The combo order
        ' comes from the camera's list of allowed values in UpdatePropertyDesc.
        g_PropList.Add(1031, Tabla(&H18, "+3", &H15, "+2 2/3", &H14, "+2 1/2", &H13, "+2 1/3", &H10, "+2", &HD, "+1 2/3",
                                   &HC, "+1 1/2", &HB, "+1 1/3", &H8, "+1", &H5, "+2/3", &H4, "+1/2", &H3, "+1/3", &H0, "0",
                                   &HFD, "-1/3", &HFC, "-1/2", &HFB, "-2/3", &HF8, "-1", &HF5, "-1 1/3", &HF4, "-1 1/2",
                                   &HF3, "-1 2/3", &HF0, "-2", &HED, "-2 1/3", &HEC, "-2 1/2", &HEB, "-2 2/3", &HE8, "-3"))
        g_PropList.Add(EDSDKTypes.PropID.kEdsPropID_ImageQuality, Tabla(&H13FF0F, "JPEG grande fina", &H12FF0F, "JPEG grande normal",
                                  &H113FF0F, "JPEG mediana fina", &H112FF0F, "JPEG mediana normal",
                                  &H213FF0F, "JPEG pequeña fina", &H212FF0F, "JPEG pequeña normal",
                                  &H640F0F, "RAW", &H640013, "RAW + JPEG grande fina"))
        g_PropList.Add(EDSDKTypes.PropID.kEdsPropID_WhiteBalance, Tabla(0, "Automático", 1, "Luz de día", 2, "Nublado", 3, "Tungsteno", 4, "Fluorescente",
                                  5, "Flash", 6, "Personalizado", 8, "Sombra", 9, "Temperatura de color"))
        ' Color temperature is generated rather than listed: 2500 to 10000 in steps of 100 gives
        ' 76 entries, e.g. 2600 shows "2600 K". An allowed value off that grid, say 2550, has no
        ' text and is skipped.
        Dim temperaturas As New Hashtable
        For k As Integer = 2500 To 10000 Step 100
            temperaturas.Add(k, k.ToString & " K")
        Next
        g_PropList.Add(EDSDKTypes.PropID.kEdsPropID_ColorTemperature, temperaturas)
    End Sub

    ''' <summary>
    ''' Builds a table from pairs of value and text.
    ''' </summary>
    Private Shared Function Tabla(ByVal ParamArray pares() As Object) As Hashtable
        Dim t As New Hashtable
        ' Reads the arguments two at a time as value then text. Stopping at Length - 2 drops a
        ' trailing unpaired argument, so 5 arguments give 2 entries and no arguments give an empty
        ' table.
        For i As Integer = 0 To pares.Length - 2 Step 2
            t.Add(pares(i), pares(i + 1))
        Next
        Return t
    End Function

End Class
