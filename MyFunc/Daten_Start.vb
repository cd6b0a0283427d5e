''' <summary>
''' The six fields of Starten's result, in its order: the EEP folder, the resource folder, the
''' version, the control-window flag, the scan setting and the layout EEP last opened.
''' </summary>
Public Class Daten_Start
    Public Directory As String = ""
    Public ResBase As String = ""
    Public Version As String = ""
    Public CtrlWindow As String = ""
    Public Scan As String = ""
    Public LastAnl As String = ""
End Class
