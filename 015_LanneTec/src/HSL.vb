''' <summary>
''' Converts hue, saturation and lightness, each expected between 0 and 1, into an opaque
''' System.Drawing.Color by working out red, green and blue as fractions and scaling them to 0–255.
''' </summary>
Public Class HSL

    Public Shared Function ToRGB(ByVal h#, ByVal s#, ByVal l#) As Drawing.Color
        Dim r#
        Dim g#
        Dim b#

        If l = 0# Then

            r = 0
            g = 0
            b = 0

        ElseIf s = 0# Then

            r = l
            g = l
            b = l

        Else

            Dim temp2#

            ' Upper and lower bounds of the channel ramp. For example, with l=0.5 and s=1, temp2=1
            ' and temp1=0, and h=0 gives red 1, green 0 and blue 0, which is pure red.
            temp2 = IIf(l <= 0.5, l * (1.0# + s), l + s - l * s)

            Dim temp1# = 2.0# * l - temp2

            Dim temp3(0 To 2) As Double

            temp3(0) = h + 1.0# / 3.0#
            temp3(1) = h
            temp3(2) = h - 1.0# / 3.0#

            Dim colour#(0 To 2)

            Dim i As Integer

            For i = 0 To 2

                ' One wrap is enough for hue in 0–1, since it is only shifted by a third.
                If temp3(i) < 0 Then temp3(i) += 1.0#
                If temp3(i) > 1 Then temp3(i) -= 1.0#

                If 6.0# * temp3(i) < 1.0# Then

                    colour(i) = temp1 + (temp2 - temp1) * temp3(i) * 6.0#

                ElseIf 2.0# * temp3(i) < 1.0# Then

                    colour(i) = temp2

                ElseIf 3.0# * temp3(i) < 2.0# Then

                    colour(i) = temp1 + (temp2 - temp1) * ((2.0# / 3.0#) - temp3(i)) * 6.0#

                Else

                    colour(i) = temp1

                End If

            Next

            r = colour(0)
            g = colour(1)
            b = colour(2)

        End If

        ToRGB = Drawing.Color.FromArgb(255.0# * r, 255.0# * g, 255.0# * b)

    End Function

End Class
