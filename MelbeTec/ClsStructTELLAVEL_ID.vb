''' <summary>
''' The track system a control panel is made for, stored as the panel's Layer.
''' </summary>
Public Class ClsStructTELLAVEL_ID
    Public Enum enm_Layer
        Rails = 1
        Tramways = 2
        Streets = 3
        Sonstiges = 4
    End Enum
End Class
