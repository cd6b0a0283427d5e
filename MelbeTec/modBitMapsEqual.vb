Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Module modBitMapsEqual
    Function IsEqual(ByVal bmp1 As Bitmap, ByVal bmp2 As Bitmap) As Boolean
        Dim equal As Boolean = True
        Dim bmd1, bmd2 As BitmapData
        Dim bd1, bd2 As Byte()
        Dim bdLen As Integer
        ' If either is nothing then return False
        If bmp1 Is Nothing Or bmp2 Is Nothing Then
            Return False
        End If

        ' If the objects refer to the same instance then return True
        If ReferenceEquals(bmp1, bmp2) Then
            Return True
        End If

        ' If the sizes are not the same there is no reason
        ' to check any further
        With bmp1
            If Not (.Width = bmp2.Width) Then Return False
            If Not (.Height = bmp2.Height) Then Return False
            If Not (.PixelFormat = bmp2.PixelFormat) Then Return False
        End With
        ' Lock the bits

        Dim rect As New Rectangle(0, 0, bmp1.Width, bmp1.Height)
        ' Both locks use a rectangle built from bmp1; it fits bmp2 only because the sizes matched
        ' above.
        bmd1 = bmp1.LockBits(rect, ImageLockMode.ReadOnly, bmp1.PixelFormat)
        bmd2 = bmp2.LockBits(rect, ImageLockMode.ReadOnly, bmp2.PixelFormat)
        ' The length from bmd1 serves both buffers because width and pixel format were checked
        ' equal. For example, 10 pixels at 24 bpp gives a stride of 32, so 5 rows give 160 bytes.
        bdLen = bmd1.Stride * bmd1.Height

        ReDim bd1(bdLen - 1)
        ReDim bd2(bdLen - 1)

        Marshal.Copy(bmd1.Scan0, bd1, 0, bdLen)
        Marshal.Copy(bmd2.Scan0, bd2, 0, bdLen)

        Dim i As Integer = 0
        For i = 0 To bdLen - 1
            ' Compare the bytes at i
            If Not (bd1(i) = bd2(i)) Then
                equal = False
                Exit For
            End If
        Next
        ' Unlock the bits and return the result
        ' as soon as False is assigned to Equal the first time,
        ' the loop will abort and the following code will be executed
        bmp1.UnlockBits(bmd1)
        bmp2.UnlockBits(bmd2)
        Return equal
    End Function


End Module
