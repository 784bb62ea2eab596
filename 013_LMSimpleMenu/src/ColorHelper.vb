' Turns palette color references into CSS text for menu styling. Each method asks the kernel's
' palette to resolve a source color into alpha plus red, green and blue, and scales the three
' channels by one factor. It then formats the result as a single rgb or rgba value, a pair of
' color declarations, or a background block. That block holds vendor-prefixed gradients plus a
' legacy filter. The class keeps only the kernel given to its constructor, so every lookup goes
' through that instance.
Imports LMHypKernelWrp11
Imports Newtonsoft.Json

Public Class ColorHelper
    Private kernel As CLMKernel

    Public Sub New(kernel As CLMKernel)
        Me.kernel = kernel
    End Sub
    ''' <summary>
    ''' Returns two "color" declarations, rgb first and then rgba, with the same channels. In CSS
    ''' the later declaration that a browser accepts is the one applied.
    ''' </summary>
    Public Function GetColorString(color1src As String, multiplyFactor As Single) As String
        Dim lColor1A As Double
        Dim lColor1Red As Integer
        Dim lColor1Green As Integer
        Dim lColor1Blue As Integer
        Dim lColor1Shade As Integer

        ' The kernel's palette lookup writes alpha, the channels and a shade into these locals.
        ' Alpha keeps its looked-up value, while only the three channels are scaled below.
        kernel.FindColorInPalette(color1src, lColor1A, lColor1Red, lColor1Green, lColor1Blue, lColor1Shade, -1)

        ' Convert.ToInt32 on a Single rounds to the nearest integer, with ties going to even. With
        ' factor 0.5, a channel of 200 becomes 100 and 101 (50.5) becomes 50. Nothing clamps the
        ' result, so a factor above 1 can push a channel past 255.
        lColor1Red = Convert.ToInt32(lColor1Red * multiplyFactor)
        lColor1Green = Convert.ToInt32(lColor1Green * multiplyFactor)
        lColor1Blue = Convert.ToInt32(lColor1Blue * multiplyFactor)

        ' N3 with the invariant culture writes a point and three decimals, so alpha 0.5 becomes
        ' 0.500 and a comma-decimal locale cannot break the rgba syntax.
        Dim color1 = $"rgba({lColor1Red}, {lColor1Green}, {lColor1Blue}, {lColor1A.ToString("N3", Globalization.CultureInfo.InvariantCulture)})"
        Dim color2 = $"rgb({lColor1Red}, {lColor1Green}, {lColor1Blue})"

        ' Example: channels 255, 128, 0 at alpha 0.5 give "color: rgb(255, 128, 0);color:rgba(255,
        ' 128, 0, 0.500);".
        Return $"color: {color2};" & "color:" & $"{color1};"
    End Function
    ''' <summary>
    ''' Uses the same lookup and scaling as GetColorString, but returns one bare value for use
    ''' inside other declarations. That value is the rgba form when withA is True, otherwise rgb,
    ''' which drops alpha.
    ''' </summary>
    Public Function GetColor(color1src As String, multiplyFactor As Single, withA As Boolean) As String
        Dim lColor1A As Double
        Dim lColor1Red As Integer
        Dim lColor1Green As Integer
        Dim lColor1Blue As Integer
        Dim lColor1Shade As Integer

        kernel.FindColorInPalette(color1src, lColor1A, lColor1Red, lColor1Green, lColor1Blue, lColor1Shade, -1)

        lColor1Red = Convert.ToInt32(lColor1Red * multiplyFactor)
        lColor1Green = Convert.ToInt32(lColor1Green * multiplyFactor)
        lColor1Blue = Convert.ToInt32(lColor1Blue * multiplyFactor)

        Dim color1 = $"rgba({lColor1Red}, {lColor1Green}, {lColor1Blue}, {lColor1A.ToString("N3", Globalization.CultureInfo.InvariantCulture)})"
        Dim color2 = $"rgb({lColor1Red}, {lColor1Green}, {lColor1Blue})"

        If withA Then Return $"{color1}"
        Return $"{color2}"
    End Function
    ''' <summary>
    ''' Builds a background block from two palette colors scaled by the same factor. The key "none"
    ''' gives a solid background-color of the first color. The keys horizontal, vertical and the two
    ''' diagonals give linear gradients from the first color to the second. Any other key matches no
    ''' case and yields only the filter line.
    ''' </summary>
    Public Function GetBackgroundColor(color1src As String, color2src As String, multiplyFactor As Single, gradientkey As String) As String
        Dim lColor1A As Double
        Dim lColor1Red As Integer
        Dim lColor1Green As Integer
        Dim lColor1Blue As Integer
        Dim lColor1Shade As Integer

        kernel.FindColorInPalette(color1src, lColor1A, lColor1Red, lColor1Green, lColor1Blue, lColor1Shade, -1)

        Dim lColor2A As Double
        Dim lColor2Red As Integer
        Dim lColor2Green As Integer
        Dim lColor2Blue As Integer
        Dim lColor2Shade As Integer
        kernel.FindColorInPalette(color2src, lColor2A, lColor2Red, lColor2Green, lColor2Blue, lColor2Shade, -1)

        lColor1Red = Convert.ToInt32(lColor1Red * multiplyFactor)
        lColor2Red = Convert.ToInt32(lColor2Red * multiplyFactor)

        lColor1Green = Convert.ToInt32(lColor1Green * multiplyFactor)
        lColor2Green = Convert.ToInt32(lColor2Green * multiplyFactor)

        lColor1Blue = Convert.ToInt32(lColor1Blue * multiplyFactor)
        lColor2Blue = Convert.ToInt32(lColor2Blue * multiplyFactor)

        Dim color1 = $"rgba({lColor1Red}, {lColor1Green}, {lColor1Blue}, {lColor1A.ToString("N3", Globalization.CultureInfo.InvariantCulture)})"
        Dim color2 = $"rgba({lColor2Red}, {lColor2Green}, {lColor2Blue}, {lColor2A.ToString("N3", Globalization.CultureInfo.InvariantCulture)})"

        ' Color.FromArgb needs each component in 0 to 255 and throws ArgumentException otherwise,
        ' so an alpha above 1 or a channel scaled past 255 fails here. Alpha is rounded to a byte
        ' with ties to even: 0.5 * 255 = 127.5 gives 128.
        Dim drwcolor1 = Drawing.Color.FromArgb(Convert.ToInt32(lColor1A * 255), lColor1Red, lColor1Green, lColor1Blue)
        Dim drwcolor2 = Drawing.Color.FromArgb(Convert.ToInt32(lColor2A * 255), lColor2Red, lColor2Green, lColor2Blue)

        ' Alpha comes first, in the #AARRGGBB form the legacy gradient filter reads: opaque pure
        ' red gives #FFFF0000.
        Dim hexColor1 = $"#{drwcolor1.A:X2}{drwcolor1.R:X2}{drwcolor1.G:X2}{drwcolor1.B:X2}"
        Dim hexColor2 = $"#{drwcolor2.A:X2}{drwcolor2.R:X2}{drwcolor2.G:X2}{drwcolor2.B:X2}"

        ' For the legacy filter, 1 means horizontal and 0 means vertical. Only the vertical key
        ' sets 0, so both diagonals get a horizontal filter.
        Dim gradientType = 1
        Dim gradientCSS = ""
        Dim directCSS = ""

        Select Case gradientkey
            Case "none"
                gradientCSS = ""
                ' Collapsing the second color onto the first makes the filter below draw a flat
                ' fill that matches the plain background-color.
                color2 = color1
                hexColor2 = hexColor1
                directCSS = "background-color: " & color1 & "; "
            Case "horizontal"
                ' The standard linear-gradient is declared last, so a browser that understands it
                ' applies it over the prefixed forms.
                gradientCSS = "background-image: -webkit-linear-gradient(left, " & color1 & " 0%, " & color2 & " 100%);" &
                    "background-image: -moz-linear-gradient(left, " & color1 & " 0%, " & color2 & " 100%);" &
                    "background-image: -o-linear-gradient(left, " & color1 & " 0%, " & color2 & " 100%);" &
                    "background-image: -webkit-gradient(linear, left top, right top, color-stop(0, " & color1 & "), color-stop(1, " & color2 & "));" &
                    "background-image: -ms-linear-gradient(left, " & color1 & " 0%, " & color2 & " 100%);" &
                    "background-image: linear-gradient(to right, " & color1 & " 0%, " & color2 & " 100%);"
            Case "vertical"
                gradientType = 0
                gradientCSS = "background-image: -webkit-linear-gradient(top, " & color1 & " 0%, " & color2 & " 100%);" &
                    "background-image: -moz-linear-gradient(top, " & color1 & " 0%, " & color2 & " 100%);" &
                    "background-image: -o-linear-gradient(top, " & color1 & " 0%, " & color2 & " 100%);" &
                    "background-image: -webkit-gradient(linear, left top, left bottom, color-stop(0, " & color1 & "), color-stop(1, " & color2 & "));" &
                    "background-image: -ms-linear-gradient(top, " & color1 & " 0%, " & color2 & " 100%);" &
                    "background-image: linear-gradient(to bottom, " & color1 & " 0%, " & color2 & " 100%);"
            Case "diagonaltlbr"
                gradientCSS = "background-image: -webkit-linear-gradient(top left, " & color1 & " 0%, " & color2 & " 100%);" &
                    "background-image: -moz-linear-gradient(top left, " & color1 & " 0%, " & color2 & " 100%);" &
                    "background-image: -o-linear-gradient(top left, " & color1 & " 0%, " & color2 & " 100%);" &
                    "background-image: -webkit-gradient(linear, left top, right bottom, color-stop(0, " & color1 & "), color-stop(1, " & color2 & "));" &
                    "background-image: -ms-linear-gradient(top left, " & color1 & " 0%, " & color2 & " 100%);" &
                    "background-image: linear-gradient(to bottom right, " & color1 & " 0%, " & color2 & " 100%);"
            Case "diagonalbltr"
                gradientCSS = "background-image: -webkit-linear-gradient(bottom left, " & color1 & " 0%, " & color2 & " 100%);" &
                    "background-image: -moz-linear-gradient(bottom left, " & color1 & " 0%, " & color2 & " 100%);" &
                    "background-image: -o-linear-gradient(bottom left, " & color1 & " 0%, " & color2 & " 100%);" &
                    "background-image: -webkit-gradient(linear, left bottom, right top, color-stop(0, " & color1 & "), color-stop(1, " & color2 & "));" &
                    "background-image: -ms-linear-gradient(bottom left, " & color1 & " 0%, " & color2 & " 100%);" &
                    "background-image: linear-gradient(to top right, " & color1 & " 0%, " & color2 & " 100%);"
        End Select

        ' This line is appended for every key, including none and unknown keys.
        gradientCSS &= "filter:progid:DXImageTransform.Microsoft.gradient(startColorstr=" & hexColor1 & ",endColorstr=" & hexColor2 & ", gradientType=" & gradientType & ");"

        ' The separator space is always present, so the result starts with a space when directCSS
        ' is empty.
        Return directCSS & " " & gradientCSS

    End Function

End Class
