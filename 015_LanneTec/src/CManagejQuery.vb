' Turns jQuery-style theme CSS into GDI+ drawings of buttons and list headers, and writes the
' opening and closing HTML for a preview page. The constructor loads the CSS text from the kernel
' under "CSS_Swatchs", and the swatch list and colour parsing both search that one string. Draw
' first paints an optional blurred drop shadow from BuildShadow, which calls AddRoundRect and
' Blur. It then calls Draw2, which reads colours through GetjQueryInfoCSS and GetColor and draws
' the rounded gradient body, the icon and the label. Each top-of-page HTML string must be followed
' by its matching bottom string, which closes the two divs, the body and the html element.
Option Explicit On

Imports System.Windows.Forms.VisualStyles.VisualStyleElement.StartPanel
Imports LMHypKernelWrp11
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Net.Mail
Imports System.Web
Imports LMUtilRes11
Imports LMWebCreatorCommon

Public Class CManagejQuery
    ''' <summary>
    ''' Theme CSS text from the kernel, searched with IndexOf by every parsing method; it is set to
    ''' an empty string when the kernel returns Nothing, so searches simply miss.
    ''' </summary>
    Private m_ccstring As String = ""
    ''' <summary>
    ''' GetSwatchs and GetjQueryInfoCSS fall back to their defaults while this is False; it is set
    ''' only as the last step of the constructor.
    ''' </summary>
    Private m_blnInitDone As Boolean = False
    Private m_kernel As CLMKernel
    Private m_ResMan As System.Resources.ResourceManager

    Public Sub New(ByVal kernel As CLMKernel)
        ' Draw2 uses this resource set to fetch icon bitmaps named "Icon_" plus the icon name.
        m_ResMan = New System.Resources.ResourceManager("LanneTec.strings", Me.GetType.Assembly)

        ' GetApplicationData fills m_ccstring by reference; the Nothing check below covers a
        ' missing entry.
        kernel.GetApplicationData("CSS_Swatchs", m_ccstring)
        If m_ccstring Is Nothing Then
            m_ccstring = ""
        End If
        m_kernel = kernel
        m_blnInitDone = True
    End Sub

    ''' <summary>
    ''' Pairs display text with a stored value; ToString returns the text, so list controls show it.
    ''' </summary>
    Public Class cItem
        Public text As String
        Public value As String
        Sub New(ByVal t As String, ByVal v As String)
            text = t
            value = v
        End Sub
        Public Overrides Function ToString() As String
            Return text
        End Function
    End Class

    ''' <summary>
    ''' Always returns "None" first, then one item for each theme letter that has a ".ui-btn-up-"
    ''' rule in the CSS.
    ''' </summary>
    Public Function GetSwatchs() As Collection
        Dim i As Integer
        Dim col As Collection = New Collection
        col.Add(New cItem("None", "None"))

        ' Before initialisation the caller gets only the "None" entry.
        If Not m_blnInitDone Then Return col

        ' Offset i selects a letter: for i = 2 the search is ".ui-btn-up-c", and a match adds an
        ' item with text "C" and value "c".
        For i = 0 To 26
            If (m_ccstring.IndexOf(".ui-btn-up-" + Chr(Asc("a") + i)) >= 0) Then col.Add(New cItem(Chr(Asc("A"c) + i), Chr(Asc("a"c) + i).ToString))
        Next

        Return col
    End Function

    ' count the leading hexadecimal color chars of a string
    Public Function CountColorChar(ByVal strcolor As String) As Integer
        Dim i As Integer

        For i = 0 To strcolor.Length - 1
            If Not (strcolor(i) >= "0"c And strcolor(i) <= "9"c Or strcolor(i) >= "a"c And strcolor(i) <= "f"c Or strcolor(i) >= "A"c And strcolor(i) <= "F"c) Then
                Return i
            End If
        Next
        Return strcolor.Length
    End Function

    ' convert a color string to value react by red
    Public Sub GetColor(ByVal strcolor As String, ByRef R As Integer, ByRef G As Integer, ByRef B As Integer)
        Dim RepeatChar As String
        Dim idxcol As Integer

        ' Resetting first means a hex run of any other length, or an error, yields black (0,0,0).
        R = 0 : G = 0 : B = 0
        Try

            ' In the short form each digit is doubled, so "Fa2" gives R=255, G=170, B=34; in the
            ' long form "EEFFaa" gives 238, 255, 170.
            idxcol = CountColorChar(strcolor)
            If (idxcol = 3) Then
                ' a color like 'Fa2'
                RepeatChar = strcolor.Substring(0, 1)
                R = Convert.ToInt32(RepeatChar + RepeatChar, 16)
                RepeatChar = strcolor.Substring(1, 1)
                G = Convert.ToInt32(RepeatChar + RepeatChar, 16)
                RepeatChar = strcolor.Substring(2, 1)
                B = Convert.ToInt32(RepeatChar + RepeatChar, 16)
            ElseIf (idxcol = 6) Then
                ' a color like 'EEFFaa'
                R = Convert.ToInt32(strcolor.Substring(0, 2), 16) ' usually '#' + R + G + B
                G = Convert.ToInt32(strcolor.Substring(2, 2), 16)
                B = Convert.ToInt32(strcolor.Substring(4, 2), 16)
            End If
        Catch ex As Exception
            ' Any exception, such as a Nothing string, is shown in a message box, and the colour
            ' stays at 0 or at the parts already decoded.
            MsgBox(ex.Message)
        End Try
    End Sub

    ' this method is quick hack and dirty, working really only with swatch css jquery
    Public Sub GetjQueryInfoCSS(ByVal themevalue As String, ByVal group As String, ByRef textcolor As System.Drawing.Color, ByRef textshadowX As Integer, ByRef textshadowY As Integer, ByRef textshadowBlur As Integer, ByRef textshadowColor As System.Drawing.Color, ByRef bgcolor As System.Drawing.Color, ByRef bgcol1 As System.Drawing.Color, ByRef bgcol2 As System.Drawing.Color, ByRef colborder As System.Drawing.Color)
        Dim idx As Integer
        Dim key As String
        Dim iStart As Integer, iEnd As Integer
        Dim strsubset As String
        Dim textcolorvalue As String, bgcolorvalue As String
        Dim textshadowvalue As String, bordercolvalue As String
        Dim bgcol1value As String, bgcol2value As String
        Dim R As Integer, G As Integer, B As Integer
        Dim strtab() As String
        Dim lenP As Integer

        ' fallback value
        If Not m_blnInitDone Then themevalue = "None"

        Try
            ' Defaults that are returned when the selector or a property is not found.
            textcolor = Color.FromArgb(255, 47, 62, 70)
            textshadowX = 0
            textshadowY = 1
            textshadowBlur = 0
            textshadowColor = Color.FromArgb(255, 255, 255, 255)
            bgcol1 = Color.FromArgb(255, 255, 255, 255)
            bgcol2 = Color.FromArgb(255, 241, 241, 241)
            colborder = Color.FromArgb(255, 204, 204, 204)

            ' <== theme chars
            key = group + "-" + themevalue

            ' ex : '.ui-btn-up-c {border: 1px solid #999999;background: #f9f9f9;background: -webkit-gradient(linear, left top, left bottom, from(#f9f9f9), to(#e8e8e8));!important;background: -webkit-linear-gradient(#f9f9f9, #e8e8e8);!important;background: -moz-linear-gradient(#f9f9f9, #e8e8e8);!important;background: -ms-linear-gradient(#f9f9f9, #e8e8e8);!important;background: -o-linear-gradient(#f9f9f9, #e8e8e8);!important;background: linear-gradient(#f9f9f9, #e8e8e8);!important;font-weight: bold;color: #e9e9e9!important;text-shadow: 0 1px 0 #f3f3f3!important;font-family: Helvetica, Arial, sans-serif;'
            iStart = m_ccstring.IndexOf(key)
            If (iStart >= 0) Then
                ' If no "}" follows, IndexOf returns -1 and Substring throws; the catch reports it
                ' and the outputs keep their defaults.
                iEnd = m_ccstring.IndexOf("}", iStart)

                strsubset = m_ccstring.Substring(iStart, iEnd - iStart)
                idx = strsubset.IndexOf("color:#")
                If (idx >= 0) Then
                    ' Exactly six characters are taken after the "#". For a three-digit colour
                    ' such as "#fff;font…", the slice is "fff;fo", and GetColor counts 3 hex
                    ' digits, so it decodes the short form. Fewer than six characters left before
                    ' "}" makes Substring throw.
                    textcolorvalue = strsubset.Substring(idx + "color:#".Length, 6) ' 6 = len(#aabbcc part of #aabbcc;)
                    Call GetColor(textcolorvalue, R, G, B)
                    textcolor = Color.FromArgb(255, R, G, B)
                End If

                idx = strsubset.IndexOf("background:#")
                If (idx >= 0) Then
                    bgcolorvalue = strsubset.Substring(idx + "background:#".Length, 6) ' 6 = len(#aabbcc part of #aabbcc;)
                    Call GetColor(bgcolorvalue, R, G, B)
                    bgcolor = Color.FromArgb(255, R, G, B)
                End If


                ' The search text includes the space after the parenthesis; the first colour after
                ' it is the gradient's top colour.
                idx = strsubset.IndexOf("linear-gradient( #")
                If (idx >= 0) Then
                    bgcol1value = strsubset.Substring(idx + "linear-gradient( #".Length, 6) ' 6 = len(#aabbcc part of #aabbcc;)
                    Call GetColor(bgcol1value, R, G, B)
                    bgcol1 = Color.FromArgb(255, R, G, B)

                    ' The bottom colour is the first ",#" at or after the gradient start:
                    ' "linear-gradient( #f9f9f9,#e8e8e8)" gives bgcol1 249,249,249 and bgcol2
                    ' 232,232,232.
                    idx = strsubset.IndexOf(",#", idx)
                    bgcol2value = strsubset.Substring(idx + ",#".Length, 6) ' 6 = len(#aabbcc part of #aabbcc;)
                    Call GetColor(bgcol2value, R, G, B)
                    bgcol2 = Color.FromArgb(255, R, G, B)
                End If

                ' The border text runs from "border:" up to ";" and is split on single spaces; the
                ' third token, without its leading "#", holds the colour. For "border:1px solid
                ' #999999" that is "999999", which gives 153,153,153.
                idx = strsubset.IndexOf("border:")
                If (idx >= 0) Then
                    iEnd = strsubset.IndexOf(";", idx)
                    bordercolvalue = strsubset.Substring(idx, iEnd - idx)

                    strtab = bordercolvalue.Split(" "c)
                    Call GetColor(strtab(2).Substring(1, 6), R, G, B)
                    colborder = Color.FromArgb(255, R, G, B)
                End If

                idx = strsubset.IndexOf("text-shadow:")
                If (idx >= 0) Then
                    iEnd = strsubset.IndexOf(";", idx)
                    lenP = "text-shadow:".Length
                    textshadowvalue = strsubset.Substring(idx + lenP, iEnd - idx - lenP)
                    ' X, Y, blur and colour are tokens 0 to 3 of a split on spaces; the empty
                    ' pieces of a space after the colon or of repeated spaces are dropped.
                    strtab = textshadowvalue.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)

                    ' Worked example: "text-shadow:0 1px 0 #f3f3f3!important" splits into "0",
                    ' "1px", "0" and "#f3f3f3!important". Removing "px" gives X=0, Y=1 and blur 0.
                    ' The colour reads the six characters after "#", so "!important" is ignored.
                    strtab(0) = strtab(0).Replace("px", "")
                    strtab(1) = strtab(1).Replace("px", "")
                    strtab(2) = strtab(2).Replace("px", "")

                    ' A token that is not numeric makes CInt throw, and the values parsed before
                    ' it are kept.
                    textshadowX = CInt(strtab(0))
                    textshadowY = CInt(strtab(1))
                    textshadowBlur = CInt(strtab(2))

                    Call GetColor(strtab(3).Substring(1, 6), R, G, B)
                    textshadowColor = Color.FromArgb(255, R, G, B)
                End If
            End If
        Catch ex As Exception
            ' Any failure stops the parsing and shows a message box; the outputs hold either
            ' defaults or whatever was parsed before the error.
            MsgBox(ex.Message)
        End Try
    End Sub

    ' <== Shadow
    Public Sub Blur(ByVal bitmapShape As Bitmap, ByVal bitmapShadow As Bitmap, ByVal valblur As Integer, ByVal Ashadow As Byte, ByVal Rshadow As Byte, ByVal Gshadow As Byte, ByVal Bshadow As Byte)
        Dim e As Integer, i As Integer, j As Integer, ix As Integer, iy As Integer
        Dim k As Integer
        Dim MAXVALBLUR As Integer = 21
        Dim ArrayShadow(MAXVALBLUR, MAXVALBLUR) As Byte
        Dim widthShadow As Integer = bitmapShadow.Width
        Dim heightShadow As Integer = bitmapShadow.Height
        Dim stride As Integer
        Dim rectImg As Rectangle = New Rectangle(0, 0, widthShadow, heightShadow)
        Dim bitmapData As BitmapData = bitmapShadow.LockBits(rectImg, ImageLockMode.WriteOnly, PixelFormat.Format32bppArgb)
        Dim dataDest As IntPtr = bitmapData.Scan0
        Dim bitmapDataShape As BitmapData = bitmapShape.LockBits(rectImg, ImageLockMode.[ReadOnly], PixelFormat.Format32bppArgb)
        Dim dataShape As IntPtr = bitmapDataShape.Scan0
        Dim val As Integer
        Dim ValueTotal As Integer
        Dim ptrindex5 As IntPtr
        Dim MidBlur As Integer
        Dim MidBlurCntr As Double
        Dim Len As Double
        Dim ValInt As Integer

        ' <== create Array blur
        If valblur Mod 2 = 0 Then
            valblur += 1
        End If
        If valblur < 2 Then
            valblur = 2
        End If
        If valblur > MAXVALBLUR Then
            valblur = MAXVALBLUR
        End If

        ' Worked example for valblur 5 and Ashadow 200: MidBlur = 2 and the falloff radius is 3. A
        ' neighbour at distance 1 gets Int(133.8) = 133, distance 2 gets 67, and the corner at
        ' distance 2.83 gets 11. Cells farther away than MidBlur+1 get 0.
        MidBlur = CInt(Int((valblur - 1) / 2))
        MidBlurCntr = CDbl(MidBlur + 1)
        For i = 0 To valblur - 1
            For j = 0 To valblur - 1
                Len = Math.Sqrt(CDbl((i - MidBlur) * (i - MidBlur) + (j - MidBlur) * (j - MidBlur)))
                If Len > MidBlurCntr Then
                    ValInt = 0
                Else
                    ValInt = CInt(Int(CDbl(Ashadow * (1.0 - (Len / MidBlurCntr)) + 0.5)))
                End If
                If ValInt > 255 Then
                    ValInt = 255
                End If
                ArrayShadow(i, j) = CByte(ValInt)
            Next
        Next
        ArrayShadow(MidBlur, MidBlur) = Ashadow

        ' Four bytes per pixel in memory order B, G, R, A, so byte 3 is alpha.
        e = 4
        stride = bitmapData.Stride
        For i = 0 To heightShadow - 1
            Dim dataSourcex As IntPtr = New IntPtr(dataDest.ToInt64() + i * stride)
            For j = 0 To widthShadow - 1
                ptrindex5 = New IntPtr(dataSourcex.ToInt64() + j * e)

                ' Only pixels fully covered at exactly Ashadow act as seeds; antialiased edge
                ' pixels with lower alpha do not spread.
                If (Marshal.ReadByte(ptrindex5, 3) = Ashadow) Then
                    For ix = -MidBlur To MidBlur
                        ' iy holds the target row only until the two row pointers are built; the
                        ' inner loop then reuses it as the column offset.
                        iy = i + ix
                        If iy < 0 Then
                            Continue For
                        End If
                        If iy >= heightShadow Then
                            Continue For
                        End If

                        Dim dataDestx As IntPtr = New IntPtr(dataDest.ToInt64() + iy * stride)
                        Dim dataShapex As IntPtr = New IntPtr(dataShape.ToInt64() + iy * stride)

                        For iy = -MidBlur To MidBlur
                            val = j + iy
                            If val < 0 Then
                                Continue For
                            End If
                            If val >= widthShadow Then
                                Continue For
                            End If
                            ' The centre is skipped because the seed pixel itself is not changed.
                            If Not (ix = 0 And iy = 0) Then
                                ' Errors on a single pixel are swallowed, so that pixel is left as
                                ' it was.
                                Try
                                    ' jump if point are on the shape
                                    ptrindex5 = New IntPtr(dataShapex.ToInt64() + val * e)
                                    ValueTotal = Marshal.ReadByte(ptrindex5, 3)
                                    ' Keeps the area under the shape itself free of shadow.
                                    If (ValueTotal = Ashadow) Then
                                        Continue For
                                    End If

                                    ' jump if point are already darker on shadow buffer
                                    ptrindex5 = New IntPtr(dataDestx.ToInt64() + val * e)
                                    ValueTotal = Marshal.ReadByte(ptrindex5, 3)
                                    If (ValueTotal = Ashadow) Then
                                        Continue For
                                    End If

                                    ' get value for blur mask
                                    Dim valOK As Byte = ArrayShadow(ix + MidBlur, iy + MidBlur)

                                    ' jump if the blur intensity is lower than existing
                                    If (ValueTotal >= valOK) Then Continue For

                                    Marshal.WriteByte(ptrindex5, 0, Bshadow)
                                    Marshal.WriteByte(ptrindex5, 1, Gshadow)
                                    Marshal.WriteByte(ptrindex5, 2, Rshadow)
                                    Marshal.WriteByte(ptrindex5, 3, valOK)
                                Catch ex As Exception

                                End Try
                            End If
                        Next
                    Next
                End If
            Next
        Next

        ' Unlocking writes the changed pixels back; until then neither bitmap can be used with
        ' GDI+.
        bitmapShape.UnlockBits(bitmapDataShape)
        bitmapShadow.UnlockBits(bitmapData)
    End Sub

    ''' <summary>
    ''' Returns a wi×hi bitmap holding only the blurred shadow ring, offset by the shadow distances,
    ''' with the button area left transparent; the caller disposes it.
    ''' </summary>
    Public Function BuildShadow(param As CjQueryDrawParameter, wi As Integer, hi As Integer) As Bitmap
        Dim w0, h0 As Object
        Dim radiusshape As Integer

        ' These Object locals do late-bound arithmetic. With a whole-number difference, CInt's
        ' round-half-to-even maps 96 to 96 and 97 to 96.
        w0 = wi - param.m_shadow_hozizontal
        h0 = hi - param.m_shadow_vertical
        w0 = CInt(w0 - 0.5)
        h0 = CInt(h0 - 0.5)

        If (param.m_data_roundedcorners) Then
            radiusshape = param.m_border_radius
        Else
            radiusshape = 0
        End If

        Dim gp As GraphicsPath = New GraphicsPath
        ' The shape always sits at the origin; without rounded corners the radius passed is 1.
        AddRoundRect(gp, 0, 0, w0, h0, radiusshape + 1) ' +1 => adjust for gif with transparent pad.

        Dim bitmapdest As Bitmap
        Dim gcb As Graphics = Nothing
        Dim graphicsPath2 As GraphicsPath
        Dim bt As SolidBrush, Shadow As SolidBrush
        Dim bitmapShadow As Bitmap
        Dim BlurMatrixCanvas As Matrix
        Dim gc2 As Graphics

        bitmapdest = New Bitmap(wi, hi, Imaging.PixelFormat.Format32bppArgb)
        gcb = Graphics.FromImage(bitmapdest)
        bt = New SolidBrush(Color.FromArgb(0, 0, 0, 0))
        Shadow = New SolidBrush(param.m_shadowcolor)
        BlurMatrixCanvas = New Matrix()
        BlurMatrixCanvas.Translate(CSng(param.m_shadow_hozizontal + 0.5), CSng(param.m_shadow_vertical + 0.5)) ' +0.5 => offset adjust for gdi+ cumulated with expected desynchro between rgb test and gif export

        ' Mask bitmap: the unshifted shape filled without antialiasing, so Blur can tell which
        ' pixels the button covers.
        bitmapShadow = New Bitmap(wi, hi, PixelFormat.Format32bppArgb)
        gcb.Dispose()
        gcb = Graphics.FromImage(bitmapShadow)
        gcb.FillPath(Shadow, gp)
        ' A copy of the path moved by the shadow offsets, plus half a pixel.
        graphicsPath2 = gp.Clone()
        graphicsPath2.Transform(BlurMatrixCanvas)
        bitmapdest.Dispose()
        bitmapdest = New Bitmap(wi, hi, PixelFormat.Format32bppArgb)
        gc2 = Graphics.FromImage(bitmapdest)
        gc2.SmoothingMode = SmoothingMode.AntiAlias
        ' The shifted shadow is filled antialiased. The unshifted shape is then cleared with
        ' SourceCopy, because drawing a fully transparent brush with SourceOver blending would
        ' leave the pixels unchanged.
        gc2.FillPath(Shadow, graphicsPath2)
        gc2.SmoothingMode = SmoothingMode.None
        gc2.CompositingMode = CompositingMode.SourceCopy
        gc2.FillPath(bt, gp)
        gc2.CompositingMode = CompositingMode.SourceOver
        ' The mask is passed as the shape and bitmapdest as the canvas to blur, using the shadow
        ' colour's alpha and its RGB values.
        Blur(bitmapShadow, bitmapdest, param.m_shadow_blur, param.m_shadowcolor.A, param.m_shadowcolor.R, param.m_shadowcolor.G, param.m_shadowcolor.B)

        gcb.Dispose()
        gc2.Dispose()
        gp.Dispose()
        graphicsPath2.Dispose()
        bt.Dispose()
        Shadow.Dispose()
        BlurMatrixCanvas.Dispose()
        bitmapShadow.Dispose()

        Return bitmapdest
    End Function

    ' graphic rectangle with corners
    Public Sub AddRoundRect(gp As GraphicsPath, X As Double, Y As Double, width As Double, height As Double, radius As Double)
        ' top line
        If width > radius * 2.0 Then gp.AddLine(CInt(Int(X + radius)), CInt(Int(Y)), CInt(Int(X + width - (radius * 2.0))), CInt(Int(Y)))
        ' topright
        If radius > 0 Then gp.AddArc(CInt(Int(X + width - (radius * 2.0))), CInt(Int(Y)), CInt(Int(radius * 2.0)), CInt(Int(radius * 2.0)), 270, 90)
        ' right line
        If height > radius * 2.0 Then gp.AddLine(CInt(Int(X + width)), CInt(Int(Y + radius)), CInt(Int(X + width)), CInt(Int(Y + height - (radius * 2.0))))
        ' botright
        If radius > 0 Then gp.AddArc(CInt(Int(X + width - (radius * 2.0))), CInt(Int(Y + height - (radius * 2.0))), CInt(Int(radius * 2)), CInt(Int(radius * 2.0)), 0, 90)
        ' bottom line
        If width > radius * 2.0 Then gp.AddLine(CInt(Int(X + width - (radius * 2.0))), CInt(Int(Y + height)), CInt(Int(X + radius)), CInt(Int(Y + height)))
        ' botleft
        If radius > 0 Then gp.AddArc(CInt(Int(X)), CInt(Int(Y + height - (radius * 2.0))), CInt(Int(radius * 2.0)), CInt(Int(radius * 2.0)), 90, 90)
        ' left line
        If height > radius * 2.0 Then gp.AddLine(CInt(Int(X)), CInt(Int(Y + height - (radius * 2.0))), CInt(Int(X)), CInt(Int(Y + radius)))
        ' topleft
        If radius > 0 Then gp.AddArc(CInt(Int(X)), CInt(Int(Y)), CInt(Int(radius * 2.0)), CInt(Int(radius * 2.0)), 180, 90)
        ' close
        gp.CloseFigure()
    End Sub

    ''' <summary>
    ''' Draws the body: a path filled with a vertical gradient and outlined in the border colour,
    ''' then the icon and the label, placed by m_data_iconpos.
    ''' </summary>
    Private Sub Draw2(gc As Graphics, param As CjQueryDrawParameter, xi As Integer, yi As Integer, wi As Integer, hi As Integer)
        Dim col1 As System.Drawing.Color, col2 As Color, col3 As Color, col4 As Color
        Dim col2a As Color, col3a As Color
        Dim TmpV As Object
        Dim ShadowTextoffsetx As Integer, ShadowTextoffsety As Integer, ShadowTextBlur As Integer
        Dim PosTextY As Integer
        Dim font As Font
        Dim sz As SizeF
        Dim FontSize As Single
        Dim PosContenuX As Integer
        Dim PosContenuY As Integer

        ' Corner radius is m_border_radius + 1 when rounded corners are on, otherwise 0.
        TmpV = param.m_border_radius
        If Not param.m_data_roundedcorners Then
            TmpV = 0
        Else
            TmpV += 1
        End If

        ' A fresh instance with the same kernel re-reads the CSS before each parse.
        Dim tc As CManagejQuery = New CManagejQuery(m_kernel)

        ' Output mapping: col1 is the text colour, col2 the text-shadow colour, col3 the flat
        ' background, col4 and col2a the gradient's top and bottom, and col3a the border.
        If (param.m_type = "Listview-Header") Then
            Call tc.GetjQueryInfoCSS(param.m_data_theme, ".ui-bar", col1, ShadowTextoffsetx, ShadowTextoffsety, ShadowTextBlur, col2, col3, col4, col2a, col3a)
        Else
            Call tc.GetjQueryInfoCSS(param.m_data_theme, ".ui-btn-up", col1, ShadowTextoffsetx, ShadowTextoffsety, ShadowTextBlur, col2, col3, col4, col2a, col3a)
        End If

        Dim gp As GraphicsPath = New GraphicsPath
        ' An icon-only button is drawn as an hi×hi square.
        If (param.m_data_iconpos = "notext") Then
            AddRoundRect(gp, xi, yi, hi, hi, TmpV)
        Else
            AddRoundRect(gp, xi, yi, wi, hi, TmpV)
        End If

        ' The gradient runs from yi to yi+hi whatever the x position, so it is always vertical.
        Dim br As LinearGradientBrush = New LinearGradientBrush(New Point(0, yi), New Point(0, yi + hi), col4, col2a)
        br.GammaCorrection = True
        Dim p As Pen = New Pen(col3a)
        With gc
            .FillPath(br, gp)
            .DrawPath(p, gp)
        End With
        br.Dispose()
        p.Dispose()
        gp.Dispose()

        FontSize = 12
        If param.m_data_mini Then FontSize = 9

        font = New Font("Arial", FontSize, FontStyle.Bold)
        sz = gc.MeasureString(param.m_label, font)

        ' The icon is loaded once from resources and cached in param; magenta pixels become
        ' transparent. If no resource has that name, no icon is drawn.
        If (param.m_Icon Is Nothing) Then
            param.m_Icon = CType(m_ResMan.GetObject("Icon_" + param.m_data_icon), Bitmap)
            If (param.m_Icon IsNot Nothing) Then param.m_Icon.MakeTransparent(Color.Magenta)
        End If

        ' Top and bottom layouts split the free height into three equal gaps. With yi=0, hi=60,
        ' icon height 18 and text height 15, offsetv is 9.5, so the icon lands at y 10 and the
        ' text at y 36.
        If (param.m_Icon IsNot Nothing) And (param.m_data_iconpos = "top") Then
            Dim offsetv As Object = CInt((hi - param.m_Icon.Height - sz.Height) / 3.0) + 0.5
            PosContenuY = CInt(yi + offsetv)
            PosTextY = CInt(yi + hi - offsetv - sz.Height)
        ElseIf (param.m_Icon IsNot Nothing) And (param.m_data_iconpos = "bottom") Then
            Dim offsetv As Object = CInt((hi - param.m_Icon.Height - sz.Height) / 3.0) + 0.5
            PosTextY = CInt(yi + offsetv)
            PosContenuY = CInt(yi + hi - offsetv - param.m_Icon.Height)
        ElseIf (param.m_Icon IsNot Nothing) And ((param.m_data_iconpos = "left") Or (param.m_data_iconpos = "right")) Then
            Dim offsetv As Object = CInt((hi - param.m_Icon.Height - sz.Height) / 3.0) + 0.5
            PosContenuY = CInt(yi + CInt((hi - param.m_Icon.Height) / 2.0) + 0.5)
            PosTextY = CInt(yi + CInt((hi - sz.Height) / 2.0) + 0.5)
        ElseIf (param.m_label <> "") Then
            PosTextY = CInt(yi + CInt((hi - sz.Height) / 2.0) + 0.5)
        End If

        If param.m_data_icon <> "None" Then
            If Not param.m_Icon Is Nothing Then
                Select Case param.m_data_iconpos
                    ' The icon-only case centres the icon in the hi×hi square on both axes.
                    Case "notext"
                        PosContenuX = xi + CInt((CDbl(hi) - param.m_Icon.Height) / 2.0 + 0.5)
                        PosContenuY = yi + CInt((CDbl(hi) - param.m_Icon.Height) / 2.0 + 0.5)
                    Case "left"
                        ' Side icons sit 6 px from the edge on mini buttons and 12 px otherwise.
                        If param.m_data_mini Then
                            PosContenuX = xi + 6
                        Else
                            PosContenuX = xi + 12
                        End If
                    Case "right"
                        If param.m_data_mini Then
                            PosContenuX = xi + wi - 6 - param.m_Icon.Width
                        Else
                            PosContenuX = xi + wi - 12 - param.m_Icon.Width
                        End If
                    Case "top"
                        PosContenuX = CInt(xi + CInt((wi - param.m_Icon.Width) / 2.0) + 0.5)
                    Case "bottom"
                        PosContenuX = CInt(xi + CInt((wi - param.m_Icon.Width) / 2.0) + 0.5)
                End Select

                If (param.m_data_iconpos <> "notext") Then
                    ' A translucent grey ellipse one pixel below the icon gives it a soft shadow;
                    ' it is not drawn for icon-only buttons.
                    If param.m_data_iconshadow Then
                        Using eb As SolidBrush = New SolidBrush(Color.FromArgb(128, 200, 200, 200))
                            gc.FillEllipse(eb, PosContenuX, PosContenuY + 1, param.m_Icon.Width, param.m_Icon.Height)
                        End Using
                    End If
                End If
                gc.DrawImage(param.m_Icon, PosContenuX, PosContenuY)
            End If
        End If


        ' The label is centred horizontally over the full width whatever the icon position, then
        ' moved 2 px left.
        If param.m_label <> "" And param.m_data_iconpos <> "notext" Then
            ' The text shadow is drawn only when it is offset; its blur value is read but never
            ' applied.
            If (ShadowTextoffsetx <> 0) Or (ShadowTextoffsety <> 0) Then
                TextRenderer.DrawText(gc, param.m_label, font, New Point(xi + CInt((wi - sz.Width) / 2.0) - 2 + ShadowTextoffsetx, PosTextY + ShadowTextoffsety), col2, TextFormatFlags.NoPrefix Or TextFormatFlags.PreserveGraphicsClipping)
            End If
            TextRenderer.DrawText(gc, param.m_label, font, New Point(xi + CInt((wi - sz.Width) / 2.0) - 2, PosTextY), col1, TextFormatFlags.NoPrefix Or TextFormatFlags.PreserveGraphicsClipping)
        End If
        font.Dispose()
    End Sub

    ''' <summary>
    ''' Draws the shadow first at the top-left, then the body on top of it. When a shadow is drawn,
    ''' the body is made smaller by the shadow offsets so the shadow shows to the right and below.
    ''' For wi=100, hi=40 and offsets 3,3, that gives BuildShadow(99,39) and a body 96×36.
    ''' </summary>
    Public Sub Draw(graf As Graphics, param As CjQueryDrawParameter, xi As Integer, yi As Integer, wi As Integer, hi As Integer)
        If param.m_data_shadow Then
            Dim bitmapdest As Bitmap = BuildShadow(param, wi - 1, hi - 1)

            Dim x As Integer = xi
            Dim y As Integer = yi
            graf.DrawImage(bitmapdest, x, y)
            bitmapdest.Dispose()

        End If

        If param.m_data_roundedcorners Or param.m_data_shadow Then
            Dim wmod As Integer = wi
            Dim hmod As Integer = hi
            If param.m_data_shadow Then
                wmod -= param.m_shadow_hozizontal
                hmod -= param.m_shadow_vertical
                ' An offset at least as large as the size falls back to the full size.
                If (wmod <= 0) Then wmod = wi
                If (hmod <= 0) Then hmod = hi
            End If
            ' The -1 keeps the outline inside the box, because a 1 px outline of width w starting
            ' at xi covers w+1 pixel columns.
            Draw2(graf, param, xi, yi, wmod - 1, hmod - 1)
        Else
            Draw2(graf, param, xi, yi, wi - 1, hi - 1)
        End If
    End Sub

    ''' <summary>
    ''' Opens a preview page for the wc-jquerymobile folder next to the executable. Each entry in
    ''' include.txt that ends in .css or .js, in any letter case, becomes a stylesheet link or a
    ''' script tag in listed order; other entries are skipped. The string ends inside two open divs
    ''' that BuildBottomHTMLPageString closes.
    ''' </summary>
    Public Function BuildTopHTMLPageString() As String
        Dim strhtml As String = ""

        strhtml += "<!doctype html>" + vbNewLine
        strhtml += "<html>" + vbNewLine
        strhtml += ("<head>") + vbNewLine
        strhtml += ("<meta name='viewport' content='width=device-width, initial-scale=1'/>") + vbNewLine
        strhtml += ("<meta http-equiv='Content-Type' content=" + """" + "text/html; charset=UTF-8" + """" + ">") + vbNewLine
        strhtml += ("<link rel='stylesheet' type=" + """" + "text/css" + """" + " href=" + """" + "./wc-jqueryMobile/lm-jquerymobile-global.css" + """" + ">") + vbNewLine

        Dim fi As FileInfo = New FileInfo(System.Windows.Forms.Application.ExecutablePath)
        Dim filepath As String = fi.Directory.FullName + "\" + "\wc-jquerymobile\include.txt"

        Dim filearr As FileArray = New FileArray(filepath)

        For Each str As Object In filearr
            Dim str2 As String = CStr(str)
            If (str2.ToLower.EndsWith(".css")) Then
                strhtml += "<link rel='stylesheet' type='text/css' href='./wc-jquerymobile/" + str2 + "' />" + vbNewLine
            ElseIf (str2.ToLower.EndsWith(".js")) Then
                strhtml += "<script src='./wc-jquerymobile/" + str2 + "'></script>" + vbNewLine
            End If
        Next

        ' Both margins are fixed at 0, so the content padding is "0px 0px 0px 0px".
        Dim PageLeftMargin As Integer = 0
        Dim PageRightMargin As Integer = 0

        strhtml += "</head>" + vbNewLine
        strhtml += "<body style='margin-Left:0px;margin-Top:0px;margin-Bottom:0px;margin-Right:0px;overflow:hidden;'>" + vbNewLine
        strhtml += ("<div id='Page' data-role='page' class='type-home' style='overflow: hidden;'>") + vbNewLine
        strhtml += ("<div data-role='content' id='PageContent' style='overflow:hidden; padding:0px " + PageRightMargin.ToString + "px 0px " + PageLeftMargin.ToString + "px;'>") + vbNewLine

        Return strhtml
    End Function

    ''' <summary>
    ''' Closes the content div, the page div, the body and the html element opened by
    ''' BuildTopHTMLPageString.
    ''' </summary>
    Public Function BuildBottomHTMLPageString() As String
        Dim strhtml As String = ""
        strhtml += "</div>" + vbNewLine
        strhtml += "</div>" + vbNewLine
        strhtml += "</body>" + vbNewLine
        strhtml += "</html>" + vbNewLine

        Return strhtml
    End Function

    ''' <summary>
    ''' Same as BuildTopHTMLPageString but uses the wc-jquery folder, omits the global stylesheet
    ''' link, and sets zero body padding.
    ''' </summary>
    Public Function BuildTopHTMLPageStringWC() As String
        Dim strhtml As String = ""

        strhtml += "<!doctype html>" + vbNewLine
        strhtml += "<html>" + vbNewLine
        strhtml += ("<head>") + vbNewLine
        strhtml += ("<meta name='viewport' content='width=device-width, initial-scale=1'/>") + vbNewLine
        strhtml += ("<meta http-equiv='Content-Type' content=" + """" + "text/html; charset=UTF-8" + """" + ">") + vbNewLine

        Dim fi As FileInfo = New FileInfo(System.Windows.Forms.Application.ExecutablePath)
        Dim filepath As String = fi.Directory.FullName + "\" + "\wc-jquery\include.txt"

        Dim filearr As FileArray = New FileArray(filepath)

        For Each str As Object In filearr
            Dim str2 As String = CStr(str)
            If (str2.ToLower.EndsWith(".css")) Then
                strhtml += "<link rel='stylesheet' type='text/css' href='./wc-jquery/" + str2 + "' />" + vbNewLine
            ElseIf (str2.ToLower.EndsWith(".js")) Then
                strhtml += "<script src='./wc-jquery/" + str2 + "'></script>" + vbNewLine
            End If
        Next
        Dim PageLeftMargin As Integer = 0
        Dim PageRightMargin As Integer = 0

        strhtml += "</head>" + vbNewLine
        strhtml += "<body style='margin-Left:0px;margin-Top:0px;margin-Bottom:0px;margin-Right:0px; padding: 0px;overflow:hidden;'>" + vbNewLine
        strhtml += ("<div id='Page' data-role='page' class='type-home' style='overflow: hidden;'>") + vbNewLine
        strhtml += ("<div data-role='content' id='PageContent' style='overflow:hidden; padding:0px " + PageRightMargin.ToString + "px 0px " + PageLeftMargin.ToString + "px;'>") + vbNewLine

        Return strhtml
    End Function

    ''' <summary>
    ''' Closing counterpart of BuildTopHTMLPageStringWC; its output is identical to
    ''' BuildBottomHTMLPageString.
    ''' </summary>
    Public Function BuildBottomHTMLPageStringWC() As String
        Dim strhtml As String = ""
        strhtml += "</div>" + vbNewLine
        strhtml += "</div>" + vbNewLine
        strhtml += "</body>" + vbNewLine
        strhtml += "</html>" + vbNewLine

        Return strhtml
    End Function

End Class
