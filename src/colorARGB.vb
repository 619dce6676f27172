''' <summary>
''' Keeps a color as separate alpha, red, green and blue bytes and converts between them,
''' System.Drawing.Color and 32-bit ARGB integers. Integer input goes through Color.FromArgb, so
''' alpha comes from the top byte.
''' </summary>
Public Structure colorARGB
    Dim a As Byte
    Dim r As Byte
    Dim g As Byte
    Dim b As Byte

    Sub New(ByVal a As Byte, ByVal r As Byte, ByVal g As Byte, ByVal b As Byte)
        Me.a = a
        Me.r = r
        Me.g = g
        Me.b = b
    End Sub
    Sub New(ByVal colorValue As Integer)
        setColor(colorValue)
    End Sub
    ''' <summary>
    ''' Alpha comes from alphaValue and the integer supplies only red, green and blue; for example
    ''' alpha 128 with &amp;HFF336699 gives a 128, r &amp;H33, g &amp;H66, b &amp;H99.
    ''' </summary>
    Sub New(ByVal alphaValue As Byte, ByVal RGBcolorValue As Integer)
        Dim bufColor = Color.FromArgb(RGBcolorValue)
        a = alphaValue
        r = bufColor.R
        g = bufColor.G
        b = bufColor.B
    End Sub
    ''' <summary>
    ''' Color型からColorARGBを生成する
    ''' </summary>
    Sub New(ByVal col As Color)
        a = col.A
        r = col.R
        g = col.G
        b = col.B
    End Sub
    Sub setColor(ByVal col As Color)
        a = col.A
        r = col.R
        g = col.G
        b = col.B
    End Sub
    Sub setColor(ByVal colorValue As Integer)
        Dim bufColor = Color.FromArgb(colorValue)
        a = bufColor.A
        r = bufColor.R
        g = bufColor.G
        b = bufColor.B
    End Sub

    Function getColor() As Color
        Return Color.FromArgb(a, r, g, b)
    End Function
End Structure
