''' <summary>
''' Holds one set of values in which every scalar is a String, so numeric values such as extents,
''' heights and atlas ratios must be parsed by the code that uses them. Atlas starts as an empty
''' list of Atlas entries, and each of those also holds only Strings.
''' </summary>
Public Class Daten_Schandlaft

    Public HorizonFile As String
    Public extX As String
    Public extY As String
    Public posX As String
    Public posY As String
    Public h_max As String
    Public h_min As String
    Public dichte As String
    Public HoehenFile As String
    Public FarbenFile As String
    Public TexturenFile As String
    Public TextureBinFile As String
    Public TextureScaleFile As String
    Public AtlasDFile As String
    Public AtlasNFile As String
    Public AtlasHFile As String
    Public AtlasTexCount As String
    Public AtlasMipMap As String
    Public AtlasRatioX As String
    Public AtlasRatioY As String
    Public AtlasMinTexX As String
    Public AtlasMinTexY As String
    Public Atlas As New List(Of Atlas)

End Class

Public Class Atlas

    Public Idx As String
    Public TexId As String
    Public tuB As String
    Public tvB As String
    Public tuE As String
    Public tvE As String
    Public flag As String

End Class
