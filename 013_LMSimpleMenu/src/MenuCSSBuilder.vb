' Builds the CSS text for a menu object from its MenuConfiguration, and every selector carries the
' literal token @ObjectName@, which this class never replaces. BuildCssTemplate is the main entry
' point. It resolves palette colors through the kernel, turns font objects into font rules and
' picks text alignment from the text-position enum. It then appends per-orientation spacing, the
' border-width and corner-radius rules from the two protected helpers and, for menus that keep one
' size in all instances, the pixel sizes from GetSizeCssString.
' EnsureFontColorIsCompatibleWithBackground stands apart: it rewrites the primary and secondary
' text colors in the configuration to black or white, so calling it before BuildCssTemplate
' changes the text colors that get emitted. Each font size is read from a freshly created font,
' because GetFontSize disposes the font it receives.
Imports LMSimpleMenu.Model
Imports LanneTec

''' <summary>
''' Holds no per-menu state. Each call reads only its argument and the two fields, so one instance
''' can produce sheets for several menus in turn.
''' </summary>
Public Class MenuCSSBuilder

    ''' <summary>
    ''' Source of palette lookups: FindColorInPalette turns a configured color value into the
    ''' channel outputs used for the rgba strings and for the contrast test.
    ''' </summary>
    Private kernel As LMHypKernelWrp11.CLMKernel
    ''' <summary>
    ''' Supplies the border color strings and the background or gradient declarations spliced into
    ''' the base rule block.
    ''' </summary>
    Private colorHelper As ColorHelper

    ''' <summary>
    ''' Both fields are set only here, so the helper always shares the kernel given to this
    ''' constructor.
    ''' </summary>
    Public Sub New(kernel As LMHypKernelWrp11.CLMKernel)
        Me.kernel = kernel
        Me.colorHelper = New ColorHelper(kernel)
    End Sub

    ''' <summary>
    ''' Retourne seulement les dimentions du menu, les styles de base sont générés par Drupal
    ''' </summary>
    ''' <param name="simpleMenu"></param>
    ''' <returns></returns>
    Public Function GetSizeCssString(simpleMenu As OBJSimpleMenu) As String

        ' Stays empty when Type is neither "vertical" nor "horizontal", so any other menu type
        ' gets no sizing rules at all.
        Dim SSScript As String = String.Empty

        Dim menuConfiguration = simpleMenu.MenuConfiguration
        ' Without a configuration or without elements there is nothing to size. The element check
        ' also guarantees that nbElements is at least 1 before it is used as a divisor below.
        If IsNothing(menuConfiguration) Then Return String.Empty
        If Not menuConfiguration.Elements.Any() Then Return String.Empty

        'Marges de la tableau
        Dim marginTop As Integer = 0
        ' All four margins are zero, so width and height equal the wrapper's w and h unless the
        ' fixed size below replaces them. A nonzero margin would shrink both the ul box and every
        ' item computation.
        Dim marginBottom As Integer = 0
        Dim marginLeft As Integer = 0
        Dim marginRight As Integer = 0

        Dim width As Integer = simpleMenu.m_objectwrp.w - marginLeft - marginRight
        Dim height As Integer = simpleMenu.m_objectwrp.h - marginTop - marginBottom

        'Si l'utilisateur l'a choisie d'être fixe
        If menuConfiguration.KeepSameSizeInAllInstances AndAlso menuConfiguration.Height > 0 AndAlso menuConfiguration.Width > 0 Then
            ' The fixed size applies only when KeepSameSizeInAllInstances is set and both stored
            ' dimensions are positive. A zero or negative Width or Height falls back to the
            ' wrapper size.
            width = menuConfiguration.Width - marginLeft - marginRight
            height = menuConfiguration.Height - marginTop - marginBottom
        End If

        Dim fontSize As Integer = GetFontSize(menuConfiguration.PrimaryTextFont.CreateFont())
        ' liBuffer is zero, so every liBuffer term in the item formulas currently adds nothing.
        ' Raising it would reserve that many pixels per item.
        Dim liBuffer As Integer = 0

        ' These floors apply to the computed item size and are also written out as CSS min-height
        ' and min-width.
        Dim minHeight As Integer = 20
        Dim minWidth As Integer = 60

        ' Count is at least 1 here because of the Any check above.
        Dim nbElements As Integer = menuConfiguration.Elements.Count

        Select Case menuConfiguration.Type

            Case "vertical"

                'Si nous sommmes en mode vertical, alors le height servira à définir la hauteur des éléments
                Dim borderSum As Integer = 0
                ' Vertical items are stacked, so only horizontal edges add to the total height.
                ' "all" counts the top and bottom of each item, the top and bottom variants (hover
                ' ones included) count one edge per item, and left or right borders add nothing.
                ' Integer.Parse throws a FormatException for a thickness that is not a whole
                ' number, and that exception leaves this method.
                If menuConfiguration.PrimaryBorderType = "all" Then
                    borderSum = Integer.Parse(menuConfiguration.PrimaryBorderThickness) * 2 * nbElements

                ElseIf menuConfiguration.PrimaryBorderType = "top" Or
                       menuConfiguration.PrimaryBorderType = "tophover" Or
                       menuConfiguration.PrimaryBorderType = "bottom" Or
                       menuConfiguration.PrimaryBorderType = "bottomhover" Then
                    borderSum = Integer.Parse(menuConfiguration.PrimaryBorderThickness) * nbElements

                End If

                ' The height left after the gaps between items (one fewer than the items), the
                ' buffers and the borders is split evenly, and one more pixel is subtracted after
                ' the division. Example: height 200, four items, spacing 5 and an "all" border of
                ' 1 give borderSum 8 and gaps of 15, so (200 - 23) / 4 - 1 = 43.25, which CInt
                ' rounds to 43. PrimarySpacing is parsed whatever the border type.
                Dim liHeight As Integer = CInt((height - (((nbElements - 1) * Integer.Parse(menuConfiguration.PrimarySpacing)) +
                                                           (liBuffer * nbElements) + borderSum)) / nbElements - 1)

                ' A crowded menu can push the share below the floor. The item then stays at 20
                ' pixels, and the items together exceed the ul height.
                If liHeight < minHeight Then liHeight = minHeight

                ' The ul gets the full box and each top-level li gets the computed height.
                ' min-height repeats the same floor for the browser.
                SSScript += "ul.level0.@ObjectName@" &
                    "{" &
                        "width: " & width.ToString & "px;" &
                        "height:" & height.ToString & "px;" &
                    "}" &
                    ".@ObjectName@ li.level0 {" &
                        "height:" & liHeight.ToString & "px; " &
                        "min-height:" & minHeight.ToString & "px;" &
                    "}"

            Case "horizontal"

                'Si nous sommmes en mode horizontal, alors le height servira à définir la hauteur des éléments et le width la largeur

                Dim borderHSum As Integer = 0 'On a besoint de cette variable pour la hauteur
                ' Items sit side by side here. Horizontal edges therefore count once against the
                ' item height, while vertical edges are multiplied by the item count against the
                ' total width.
                Dim borderWSum As Integer = 0 'On a besoint de cette variable pour la largeur

                ' "all" adds both edges in each direction. The top and bottom variants, plain or
                ' hover, touch only the height, and the left and right variants touch only the
                ' width. "none" or any other value leaves both sums at zero.
                If menuConfiguration.PrimaryBorderType = "all" Then
                    borderHSum = Integer.Parse(menuConfiguration.PrimaryBorderThickness) * 2
                    borderWSum = Integer.Parse(menuConfiguration.PrimaryBorderThickness) * 2


                ElseIf menuConfiguration.PrimaryBorderType = "top" Or
                       menuConfiguration.PrimaryBorderType = "tophover" Or
                       menuConfiguration.PrimaryBorderType = "bottom" Or
                       menuConfiguration.PrimaryBorderType = "bottomhover" Then
                    borderHSum = Integer.Parse(menuConfiguration.PrimaryBorderThickness)


                ElseIf menuConfiguration.PrimaryBorderType = "left" Or
                       menuConfiguration.PrimaryBorderType = "lefthover" Or
                       menuConfiguration.PrimaryBorderType = "right" Or
                       menuConfiguration.PrimaryBorderType = "righthover" Then
                    borderWSum = Integer.Parse(menuConfiguration.PrimaryBorderThickness)

                End If

                ' Each item takes the full height minus its own horizontal borders. With height 50
                ' and an "all" border of 1, liHeight is 48.
                Dim liHeight As Integer = height - (liBuffer + borderHSum)
                ' Space used by everything except the item contents: the gaps between items, the
                ' buffers and the per-item vertical borders. Example: three items, spacing 10 and
                ' a "left" border of 2 give 2 * 10 + 0 + 2 * 3 = 26.
                Dim liWidthTmp As Integer = ((nbElements - 1) * Integer.Parse(menuConfiguration.PrimarySpacing)) + (liBuffer * nbElements) + (borderWSum * nbElements)
                ' An even share of what remains, with one pixel taken off after the division and
                ' the result rounded by CInt. Continuing the example with width 401: (401 - 26) /
                ' 3 - 1 = 124.
                Dim liWidth As Integer = CInt((width - liWidthTmp) / nbElements - 1)

                ' When either floor applies, the items no longer fit, and reste below becomes
                ' negative.
                If liHeight < minHeight Then liHeight = minHeight
                If liWidth < minWidth Then liWidth = minWidth

                ' Pixels left over after all items and fixed parts, which is 401 - 3 * 124 - 26 =
                ' 3 in the example. They are handed to the first and last items so that the row
                ' fills the ul exactly.
                Dim reste As Integer = width - (nbElements * liWidth) - liWidthTmp 'Nous permet d'obtenir un durée restant une fois que les li ont pris toutes la même largeur
                ' Takes the floor of half the remainder, so 3 gives mLeft 1. For a negative reste,
                ' Floor moves toward the more negative value, so -3 gives -2.
                Dim mLeft As Integer = CInt(Math.Floor(reste / 2)) 'int.floor(enlève tout ce qui est décimale, important à dire spécifiquement dans VB!)
                ' With a single item, the first-child and last-child rules hit the same li, and
                ' the later last-child rule wins, so that li gets liWidth + mRight. Example: width
                ' 300 with no borders gives liWidth 299, reste 1, mRight 1 and a 300-pixel item.
                Dim mRight As Integer

                ' An odd remainder leaves one pixel over, and it goes to the last item. A reste of
                ' 3 gives mLeft 1 and mRight 2, so widths 125, 124 and 126 plus the 26 fixed
                ' pixels add back up to 401. VB Mod keeps the sign, so a negative odd reste also
                ' lands in the Else branch: -3 gives mLeft -2 and mRight -1, which still sum to
                ' -3.
                If (reste Mod 2 = 0) Then
                    mRight = mLeft
                Else
                    'Nous avons un reste décimal, on va donc ajouter un pixel à la marge droite du dernier élément de la liste
                    mRight = mLeft + 1
                End If

                'Nous sommes obligés de retirer un pixel au width et height car un overflow non visible se crée (peut être un problème lié à Drupal ou Firefox, à investiguer à partir du module)
                SSScript += "ul.level0.@ObjectName@" &
                    "{" &
                        "width: " & width.ToString & "px;" &
                        "height:" & height.ToString & "px;" &
                    "}" &
                    ".@ObjectName@ li.level0 {" &
                        "height:" & liHeight.ToString & "px; min-height:" & minHeight.ToString & "px; " &
                        "width:" & liWidth.ToString & "px; min-width:" & minWidth.ToString & "px;" &
                    "}" &
                    ".@ObjectName@ li.level0:first-child {" &
                        "width: " & (liWidth + mLeft).ToString & "px;" &
                    "}" &
                    ".@ObjectName@ li.level0:last-child {" &
                        "width: " & (liWidth + mRight).ToString & "px;" &
                    "}"

        End Select

        ' Returns sizing rules only. BuildCssTemplate appends this output at its end when the menu
        ' keeps the same size across instances.
        Return SSScript
    End Function

    ''' <summary>
    ''' Produces the full style sheet for one menu: colors, fonts, text alignment, base list layout,
    ''' hover effects, the submenu swing animation, spacing, borders, corner radii and, for
    ''' fixed-size menus, sizing. Like GetSizeCssString, it returns an empty string when there is no
    ''' configuration or no element.
    ''' </summary>
    Public Function BuildCssTemplate(simpleMenu As OBJSimpleMenu) As String

        ' Rules are appended in order, and a later rule of equal specificity overrides an earlier
        ' one. The border-width and radius rules must therefore come after the base block, which
        ' sets a full border shorthand.
        Dim CSSScript As String = String.Empty

        Dim menuConfiguration = simpleMenu.MenuConfiguration
        If IsNothing(menuConfiguration) Then Return String.Empty
        If Not menuConfiguration.Elements.Any Then Return String.Empty

        'Couleur du background lorsque la souris ne survol pas un élément
        Dim HOver_BGColor As String = menuConfiguration.PrimaryColor

        ' These outputs are filled by each FindColorInPalette call and reused by the
        ' secondary-color lookup further down. Tr goes into the rgba strings with three decimals
        ' in the invariant culture, so the alpha always uses a dot as the decimal separator,
        ' whatever the server locale.
        Dim Tr As Double
        Dim Tred As Integer
        Dim Tgreen As Integer
        Dim Tblue As Integer
        Dim Talpha As Integer
        kernel.FindColorInPalette(HOver_BGColor, Tr, Tred, Tgreen, Tblue, Talpha, -1)
        HOver_BGColor = "rgba(" & Tred & ", " & Tgreen & ", " & Tblue & ", " & Tr.ToString("N3", System.Globalization.CultureInfo.InvariantCulture) & ")"

        Dim c As Color = Color.FromArgb(Tred, Tgreen, Tblue)

        Dim brightn As Integer = Math.Min(Talpha + 10, 100)
        Dim darkn As Integer = Math.Max(Talpha - 10, 0)
        Dim color1 As Color = HSL.ToRGB(c.GetHue() / 360.0F, c.GetSaturation(), brightn / 100.0)
        Dim color0 As Color = HSL.ToRGB(c.GetHue() / 360.0F, c.GetSaturation(), darkn / 100.0)

        '******************************************************************************
        ' COULEUR DES TEXTE
        '******************************************************************************
        Dim mcolor As System.Drawing.Color = menuConfiguration.PrimaryTextFont.col
        ' Text colors drop the alpha channel of the font color and are written as rgb with decimal
        ' channels. For example, R 255, G 128, B 0 becomes rgb(255, 128, 0).
        Dim Primary_FColor As String = "rgb(" & mcolor.R.ToString & ", " & mcolor.G.ToString & ", " & mcolor.B.ToString & ")"
        Dim mcolor2 As System.Drawing.Color = menuConfiguration.SecondaryTextFont.col
        Dim Secondary_FColor As String = "rgb(" & mcolor2.R.ToString & ", " & mcolor2.G.ToString & ", " & mcolor2.B.ToString & ")"

        Dim Secondary_BGColor As String = menuConfiguration.SecondaryColor
        ' Reuses the output variables from the primary lookup. Secondary_BGColor becomes the plain
        ' background of submenu items in the base block.
        kernel.FindColorInPalette(Secondary_BGColor, Tr, Tred, Tgreen, Tblue, Talpha, -1)
        Secondary_BGColor = "rgba(" & Tred & ", " & Tgreen & ", " & Tblue & ", " & Tr.ToString("N3", System.Globalization.CultureInfo.InvariantCulture) & ")"

        'Section du lien primaire

        Dim Primary_FWeight As String = "font-weight: " & menuConfiguration.PrimaryTextFont.lfWeight & ";"
        ' Every "~" in the face name becomes a space before the name is quoted. The primary family
        ' uses single quotes, which the final escaping leaves alone.
        Dim Primary_FFamily As String = "font-family: '" & menuConfiguration.PrimaryTextFont.lfFaceName.Replace("~", " ") & "';"

        ' Each GetFontSize call gets a font created just for it, because GetFontSize disposes its
        ' argument. The Single size is concatenated as text and marked !important.
        Dim Primary_FSize As String = "font-size: " & GetFontSize(menuConfiguration.PrimaryTextFont.CreateFont()) & "px !important;"
        ' lfItalic and lfUnderline are compared with 1. Any other value gives the normal style and
        ' no decoration.
        Dim Primary_FStyle As String = If(menuConfiguration.PrimaryTextFont.lfItalic = 1, "font-style: italic;", "font-style: normal;")
        Dim Primary_FDeco As String = If(menuConfiguration.PrimaryTextFont.lfUnderline = 1, "text-decoration: underline;", "text-decoration: none;")

        Dim Primary_FHeigth As String = "line-height: " & (GetFontSize(menuConfiguration.PrimaryTextFont.CreateFont()) * 3) & "px !important;"
        Dim Primary_FHeigth0 As String = (GetFontSize(menuConfiguration.PrimaryTextFont.CreateFont()) * 3) & "px"


        'Content section du lien primaire lorsque le lien est en hover
        Dim Primary_FHoverContent As String = "color: rgb(" & menuConfiguration.PrimaryHoverTextFont.col.R.ToString & ", " & menuConfiguration.PrimaryHoverTextFont.col.G.ToString & ", " & menuConfiguration.PrimaryHoverTextFont.col.B.ToString & ")" &
                                            ";font-weight: " & menuConfiguration.PrimaryHoverTextFont.lfWeight & ";font-family: '" & menuConfiguration.PrimaryHoverTextFont.lfFaceName.Replace("~", " ") & "';font-size: " & GetFontSize(menuConfiguration.PrimaryHoverTextFont.CreateFont()) & "px !important;" &
                                             If(menuConfiguration.PrimaryHoverTextFont.lfItalic = 1, "font-style: italic;", "font-style: normal;") & If(menuConfiguration.PrimaryHoverTextFont.lfUnderline = 1, "text-decoration: underline;", "text-decoration: none;")

        'Section du lien secondaire
        Dim Secondary_FWeight As String = "font-weight: " & menuConfiguration.SecondaryTextFont.lfWeight & ";"
        ' Unlike the primary and both hover families, the secondary family is wrapped in Chr(34)
        ' double quotes. The final Replace turns each of them into a backslash followed by a quote
        ' in the returned text.
        Dim Secondary_FFamily As String = "font-family: " & Chr(34) & menuConfiguration.SecondaryTextFont.lfFaceName.Replace("~", " ") & Chr(34) & ";"
        Dim Secondary_FSize As String = "font-size: " & GetFontSize(menuConfiguration.SecondaryTextFont.CreateFont()) & "px !important;"
        Dim Secondary_FStyle As String = If(menuConfiguration.SecondaryTextFont.lfItalic = 1, "font-style: italic;", "font-style: normal;")
        Dim Secondary_FDeco As String = If(menuConfiguration.SecondaryTextFont.lfUnderline = 1, "text-decoration: underline;", "text-decoration: none;")

        Dim Secondary_FHeigth As String = "line-height: " & (GetFontSize(menuConfiguration.SecondaryTextFont.CreateFont()) * 3) & "px !important;"
        Dim Secondary_FHeigth0 As String = (GetFontSize(menuConfiguration.SecondaryTextFont.CreateFont()) * 3) & "px"


        'Content section du lien secondaire lorsque le lien est en hover
        Dim Secondary_FHoverContent As String = "color: rgb(" & menuConfiguration.SecondaryHoverTextFont.col.R.ToString & ", " & menuConfiguration.SecondaryHoverTextFont.col.G.ToString & ", " & menuConfiguration.SecondaryHoverTextFont.col.B.ToString & ")" &
                                             ";font-weight: " & menuConfiguration.SecondaryHoverTextFont.lfWeight & ";font-family: '" & menuConfiguration.SecondaryHoverTextFont.lfFaceName.Replace("~", " ") & "';font-size: " & GetFontSize(menuConfiguration.SecondaryHoverTextFont.CreateFont()) & "px !important;" &
                                              If(menuConfiguration.SecondaryHoverTextFont.lfItalic = 1, "font-style: italic;", "font-style: normal;") & If(menuConfiguration.SecondaryHoverTextFont.lfUnderline = 1, "text-decoration: underline;", "text-decoration: none;")

        'Gestion de la largeur du menu
        Dim marginTop As Integer = 0
        Dim marginBottom As Integer = 0
        Dim marginLeft As Integer = 0
        Dim marginRight As Integer = 0

        ' Same zero margins and fixed-size rule as in GetSizeCssString. Both methods need to
        ' derive width and height the same way for the container rule and the item sizing to
        ' agree.
        Dim width As Integer = simpleMenu.m_objectwrp.w - marginLeft - marginRight
        Dim height As Integer = simpleMenu.m_objectwrp.h - marginTop - marginBottom

        'Si l'utilisateur l'a choisie d'être fixe
        If menuConfiguration.KeepSameSizeInAllInstances AndAlso menuConfiguration.Height > 0 AndAlso menuConfiguration.Width > 0 Then
            ' The container id selector gets a fixed size only here. A menu with
            ' KeepSameSizeInAllInstances but a zero dimension gets no container rule, yet
            ' GetSizeCssString is still appended at the end and then sizes from the wrapper.
            width = menuConfiguration.Width - marginLeft - marginRight
            height = menuConfiguration.Height - marginTop - marginBottom

            'La taille est fixe

            CSSScript += "#@ObjectName@ {width:" & width.ToString & "px; height:" & height.ToString & "px;}"
        End If

        Dim widthCenter As Integer = width / 2
        Dim widthCenter2 As Integer = widthCenter - 4

        ' The Single size converts to Integer with round-half-to-even, so 12.5 becomes 12. It is
        ' used only for the middle-alignment offset below.
        Dim fontSize As Integer = GetFontSize(menuConfiguration.PrimaryTextFont.CreateFont())

        'gestion du menu primaire
        Dim POY As String = "top:0px; position:absolute;" 'Декларирование по умолчанию
        ' Stays empty unless the position is a middle one, which leaves the hover span rule in the
        ' base block empty.
        Dim POYHover As String = ""
        ' The enum member name is lowercased and searched by substring. A single name can
        ' therefore drive both POY, through words such as middle or bottom, and POXH, through left
        ' or right. Any name without middle or bottom keeps the absolute top placement.
        Dim PYPOS As String = [Enum].GetName(GetType(Model.TextPosition), menuConfiguration.PrimaryTextPosition).ToLower
        If PYPOS.Contains("middle") Then
            ' Pulls the span up by half the font size, floored: 14 gives margin-top:-7px, and 15
            ' also gives -7px. This value replaces the absolute positioning, so the span stays in
            ' normal flow.
            POY = "margin-top:-" & Math.Floor(fontSize / 2).ToString & "px;"

            ' Computed from the hover font, so the offset still matches when the hover text has a
            ' different size.
            POYHover = "margin-top:-" & Math.Floor(GetFontSize(menuConfiguration.PrimaryHoverTextFont.CreateFont()) / 2).ToString & "px;"
        ElseIf PYPOS.Contains("bottom") Then
            ' Bottom placement keeps absolute positioning but anchors the span to the bottom edge
            ' instead of the top.
            POY = "bottom:0px; position:absolute;"
        End If

        Dim POXH As String = ""
        ' When the name holds neither right nor left, no rule is added, and the span inherits
        ' text-align:center from the ul.level0 rule in the base block.
        If (PYPOS.Contains("right")) Then
            POXH = "text-align:right;"
        ElseIf (PYPOS.Contains("left")) Then
            POXH = "text-align:left;"
        End If

        ' Submenu text defaults to left alignment, unlike top-level text, and only right or center
        ' changes it. SPOXH, POY, POYHover and POXH are then spliced into the base rule block.
        ' That block also sets list resets, the table and table-cell layout that centers text
        ' vertically in each item, colors, fonts, hover backgrounds with 0.9 passed to
        ' GetBackgroundColor, a 0.25s background transition, and the lm3dactive classes that swing
        ' submenu items in and out.
        Dim PBOY = [Enum].GetName(GetType(Model.TextPosition), menuConfiguration.SecondaryTextPosition).ToLower
        Dim SPOXH As String = "text-align:left;"
        If PBOY.Contains("right") Then
            SPOXH = "text-align:right;"
        ElseIf PBOY.Contains("center") Then
            SPOXH = "text-align:center;"
        End If

        'Génération du CSS de base
        CSSScript += "#@ObjectName@{overflow:visible}" &
            "ul.@ObjectName@{list-style-type:none;margin:0;padding:0;}" &
            "ul.@ObjectName@.level0{overflow:hidden;text-align:center;}" &
            "ul.@ObjectName@:not(.level0){position:absolute;}" &
            ".@ObjectName@ a{position:relative;text-decoration:none;display:block;}" &
            ".@ObjectName@.level0 a{width:100%;height:100%;}" &
            ".@ObjectName@ li.level0 a {display: table !important;}" &
            ".@ObjectName@ li.level0 a > span{width:100%; padding:5px; box-sizing: border-box; " & POY & POXH & "display:table-cell; vertical-align:middle;}" &
            ".@ObjectName@ li.level0:hover a > span{" & POYHover & "}" &
            ".@ObjectName@ li a i.fa{margin-left:5px;}" &
            ".@ObjectName@ li.level0:first-child{margin-left:0;} " &
            ".@ObjectName@ li.level0:last-child{margin-right:0;}" &
            ".@ObjectName@ li{position:relative;cursor:pointer} " &
            ".@ObjectName@ li.level0{padding:0;}" &
            ".@ObjectName@ li.level0{border:" & menuConfiguration.PrimaryBorderThickness & "px solid " & colorHelper.GetColor(menuConfiguration.PrimaryBorderColor, 1, False) & ";border:" & menuConfiguration.PrimaryBorderThickness & "px solid " & colorHelper.GetColor(menuConfiguration.PrimaryBorderColor, 1, True) & ";}" &
            ".@ObjectName@ li:not(.level0){background:" & Secondary_BGColor & ";border:" & menuConfiguration.SecondaryBorderThickness & "px solid " & colorHelper.GetColor(menuConfiguration.SecondaryBorderColor, 1, False) & ";border:" & menuConfiguration.SecondaryBorderThickness & "px solid " & colorHelper.GetColor(menuConfiguration.SecondaryBorderColor, 1, True) & ";}" &
            ".@ObjectName@ li.level0{" & colorHelper.GetBackgroundColor(menuConfiguration.PrimaryColor, menuConfiguration.PrimaryGradientColor, 1, menuConfiguration.PrimaryGradientType) & "}" &
            ".@ObjectName@ li:not(.level0){" & colorHelper.GetBackgroundColor(menuConfiguration.SecondaryColor, menuConfiguration.SecondaryGradientColor, 1, menuConfiguration.SecondaryGradientType) & "}" &
            ".@ObjectName@ li.level0 a{color:" & Primary_FColor & ";}" &
             ".@ObjectName@ li.level0 a > span{" & Primary_FFamily & Primary_FSize & Primary_FWeight & Primary_FStyle & Primary_FDeco & " }" &
             ".@ObjectName@ li.level0:hover a > span{" & Primary_FHoverContent & " }" &
            ".@ObjectName@ li:not(.level0) a{padding:10px;color:" & Secondary_FColor & ";" & Secondary_FFamily & Secondary_FSize & Secondary_FWeight & Secondary_FStyle & Secondary_FDeco & "}" &
            ".@ObjectName@ li:not(.level0) a{" & SPOXH & "}" &
            ".@ObjectName@ li:not(.level0):hover a{" & Secondary_FHoverContent & "}" &
            ".@ObjectName@ li.level0:hover{" & colorHelper.GetBackgroundColor(menuConfiguration.PrimaryHoverColor, menuConfiguration.PrimaryHoverGradientColor, 0.9, menuConfiguration.PrimaryHoverGradientType) & "}" &
            ".@ObjectName@ li:not(.level0):hover{" & colorHelper.GetBackgroundColor(menuConfiguration.SecondaryHoverColor, menuConfiguration.SecondaryHoverGradientColor, 0.9, menuConfiguration.SecondaryHoverGradientType) & "}" &
            ".@ObjectName@ li:not(.level0) span{white-space:nowrap;}" &
            ".@ObjectName@ li{transition: background 0.25s ease-in-out;-moz-transition: background 0.25s ease-in-out;-webkit-transition: background 0.25s ease-in-out;}" &
            "ul.@ObjectName@.lm3dactive {" &
            "display: none;" &
            "perspective: 250px;" &
            "}" &
            "ul.@ObjectName@.lm3dactive > li {" &
            ";transform: rotateY(100deg) translateY(20px);" &
            "transform-origin: left top;" &
            "opacity: 0;" &
            "transition: opacity 0.6s ease, transform 0.65s ease;" &
            "}" &
            "ul.@ObjectName@.lm3dactive > li.swing-in {" &
            "transform: rotateY(0deg) translateY(0px);" &
            "opacity: 1;" &
            "}" &
            "ul.@ObjectName@.lm3dactive > li.swing-out {" &
            "transform-origin: right top;" &
            "transform: rotateY(-100deg) translateY(20px);" &
            "opacity: 0;" &
            "}"


        'Section du flèchage
        If menuConfiguration.PrimaryShowCaret = False Then
            ' The base block always gives i.fa icons a left margin. This rule hides them on
            ' top-level links when the primary caret is turned off.
            CSSScript += ".@ObjectName@ li.level0 a i.fa{display:none;}"
        End If

        If menuConfiguration.SecondaryShowCaret = False Then
            ' Same hiding for submenu links, whose selector excludes level0 items.
            CSSScript += ".@ObjectName@ li:not(.level0) a i.fa{display:none;}"
        End If

        'Génération du CSS de base
        Select Case menuConfiguration.Type
            Case "vertical"
                ' Vertical menus space top-level and submenu items with top and bottom margins,
                ' then zero the outer margins of the first and last top-level items.
                ' PrimarySpacing and SecondarySpacing are inserted as raw configured text.
                CSSScript += ".@ObjectName@ li.level0{margin-top:" & menuConfiguration.PrimarySpacing & "px; margin-bottom:" & menuConfiguration.PrimarySpacing & "px;}.@ObjectName@ li:not(.level0){margin-top:" & menuConfiguration.SecondarySpacing & "px; margin-bottom:" & menuConfiguration.SecondarySpacing & "px;}"
                CSSScript += ".@ObjectName@ li.level0:first-child{margin-top:0;}.@ObjectName@ li.level0:last-child{margin-bottom:0;}"
                ' The base block gives every item a border of the configured thickness on all four
                ' sides, and these later width rules of equal specificity narrow it to the
                ' configured sides. In that block each border is declared twice with different
                ' GetColor flags: the browser keeps the second declaration when it accepts it, and
                ' otherwise falls back to the first.
                CSSScript += GetBorderWidthCSSString(menuConfiguration)
                CSSScript += GetBorderRadiusStyleCSSString(menuConfiguration)

            Case "horizontal"
                ' Horizontal menus put only a left margin between top-level items. The base
                ' block's first-child rule is more specific and keeps the first item at zero,
                ' giving the (n - 1) gaps assumed by GetSizeCssString. Submenus still stack with
                ' top and bottom margins.
                CSSScript += ".@ObjectName@ li.level0{margin-left: " & menuConfiguration.PrimarySpacing & "px;} .@ObjectName@ li:not(.level0){margin-top:" & menuConfiguration.SecondarySpacing & "px; margin-bottom:" & menuConfiguration.SecondarySpacing & "px;}"
                ' Top-level items become inline-block so they line up in a row, and the centered
                ' ul spreads any leftover space around them. vertical-align top lines up items of
                ' different heights at their top edges.
                CSSScript += ".@ObjectName@ li.level0{float: none;vertical-align: top;display: inline-block;*display: inline;}"
                CSSScript += GetBorderWidthCSSString(menuConfiguration)
                CSSScript += GetBorderRadiusStyleCSSString(menuConfiguration)
        End Select

        ' Sizing rules are appended only for fixed-size menus; otherwise item sizes come from the
        ' base layout alone.
        If menuConfiguration.KeepSameSizeInAllInstances = True Then
            CSSScript += GetSizeCssString(simpleMenu)
        End If

        ' Every double quote in the sheet becomes a backslash followed by a quote. This covers the
        ' secondary font family quotes, any quote inside colorHelper output, and the sizing rules
        ' appended just before.
        Return CSSScript.Replace(Chr(34), "\" & Chr(34))
    End Function

    ''' <summary>
    ''' Cette méthode permet de déterminer le contraste optimal entre la couleur de fond et le texte écrit
    ''' </summary>
    ''' <param name="menuConfiguration"></param>
    Public Sub EnsureFontColorIsCompatibleWithBackground(menuConfiguration As MenuConfiguration)

        ' Each color is handled in its own Try, so a failed primary lookup does not stop the
        ' secondary one. On an exception, the text color is left as it was.
        Try

            Dim Tr As Double
            Dim Tred As Integer
            Dim Tgreen As Integer
            Dim Tblue As Integer
            Dim Talpha As Integer
            ' Only the red, green and blue outputs matter here; Tr and Talpha are ignored.
            kernel.FindColorInPalette(menuConfiguration.PrimaryColor, Tr, Tred, Tgreen, Tblue, Talpha, -1)

            ' Text turns black when at least two of the three channels exceed 127, and white
            ' otherwise. For example, (200, 200, 40) has two bright channels and gets black, while
            ' (200, 60, 60) has one and gets white.
            If ((Tred > 127) And (Tgreen > 127)) Or ((Tgreen > 127) And (Tblue > 127)) Or ((Tblue > 127) And (Tred > 127)) Then
                ' Opaque black replaces any earlier text color, including one set by hand. The
                ' hover fonts are not touched.
                menuConfiguration.PrimaryTextFont.col = System.Drawing.Color.FromArgb(255, 0, 0, 0)
            Else
                menuConfiguration.PrimaryTextFont.col = System.Drawing.Color.FromArgb(255, 255, 255, 255)
            End If

        Catch ex As Exception
            'Impossible d'obtenir la couleur
        End Try

        Try

            Dim Tr As Double
            Dim Tred As Integer
            Dim Tgreen As Integer
            Dim Tblue As Integer
            Dim Talpha As Integer
            ' Same test, applied to the submenu background and SecondaryTextFont.
            kernel.FindColorInPalette(menuConfiguration.SecondaryColor, Tr, Tred, Tgreen, Tblue, Talpha, -1)

            If ((Tred > 127) And (Tgreen > 127)) Or ((Tgreen > 127) And (Tblue > 127)) Or ((Tblue > 127) And (Tred > 127)) Then
                menuConfiguration.SecondaryTextFont.col = System.Drawing.Color.FromArgb(255, 0, 0, 0)
            Else
                menuConfiguration.SecondaryTextFont.col = System.Drawing.Color.FromArgb(255, 255, 255, 255)
            End If

        Catch ex As Exception
            'Impossible d'obtenir la couleur
        End Try

    End Sub

    ''' <summary>
    ''' Gère les largeurs des bordures
    ''' </summary>
    ''' <param name="menuConfiguration"></param>
    Protected Function GetBorderWidthCSSString(menuConfiguration As MenuConfiguration) As String

        ' Returns an empty string for a missing configuration. A border type outside the listed
        ' values adds no rule for that level, which leaves the base block's full border on all
        ' four sides.
        Dim borderWidth As String = ""

        If Not IsNothing(menuConfiguration) Then

            ' Primary types target li.level0. Plain side types keep the thickness on one edge and
            ' zero the other three, while "none" zeroes all four.
            Select Case menuConfiguration.PrimaryBorderType
                Case "all"
                    ' The thickness is inserted as the raw configured text without parsing, so
                    ' whatever string is stored appears in front of px.
                    borderWidth &= ".@ObjectName@ li.level0{border-top-width: " & menuConfiguration.PrimaryBorderThickness & "px; border-right-width: " & menuConfiguration.PrimaryBorderThickness & "px; border-bottom-width: " & menuConfiguration.PrimaryBorderThickness & "px; border-left-width: " & menuConfiguration.PrimaryBorderThickness & "px;}"
                Case "none"
                    borderWidth &= ".@ObjectName@ li.level0{border-top-width: 0px; border-right-width: 0px; border-bottom-width: 0px; border-left-width: 0px;}"
                Case "top"
                    borderWidth &= ".@ObjectName@ li.level0{border-top-width: " & menuConfiguration.PrimaryBorderThickness & "px; border-right-width: 0px; border-bottom-width: 0px; border-left-width: 0px;}"
                Case "right"
                    borderWidth &= ".@ObjectName@ li.level0{border-top-width: 0px; border-right-width: " & menuConfiguration.PrimaryBorderThickness & "px; border-bottom-width: 0px; border-left-width: 0px;}"
                Case "bottom"
                    borderWidth &= ".@ObjectName@ li.level0{border-top-width: 0px; border-right-width: 0px; border-bottom-width: " & menuConfiguration.PrimaryBorderThickness & "px; border-left-width: 0px;}"
                Case "left"
                    borderWidth &= ".@ObjectName@ li.level0{border-top-width: 0px; border-right-width: 0px; border-bottom-width: 0px; border-left-width: " & menuConfiguration.PrimaryBorderThickness & "px;}"
                Case "tophover"
                    ' Hover variants zero every edge in the normal state and restore one edge only
                    ' under :hover. The :hover rule is more specific, so it wins while the item is
                    ' hovered.
                    borderWidth &= ".@ObjectName@ li.level0{border-top-width: 0px; border-right-width: 0px; border-bottom-width: 0px; border-left-width: 0px;}" &
                                ".@ObjectName@ li.level0:hover{border-top-width: " & menuConfiguration.PrimaryBorderThickness & "px; border-right-width: 0px; border-bottom-width: 0px; border-left-width: 0px;}"
                Case "righthover"
                    borderWidth &= ".@ObjectName@ li.level0{border-top-width: 0px; border-right-width: 0px; border-bottom-width: 0px; border-left-width: 0px;}" &
                                ".@ObjectName@ li.level0:hover{border-top-width: 0px; border-right-width: " & menuConfiguration.PrimaryBorderThickness & "px; border-bottom-width: 0px; border-left-width: 0px;}"
                Case "bottomhover"
                    borderWidth &= ".@ObjectName@ li.level0{border-top-width: 0px; border-right-width: 0px; border-bottom-width: 0px; border-left-width: 0px;}" &
                        ".@ObjectName@ li.level0:hover{border-top-width: 0px; border-right-width: 0px; border-bottom-width: " & menuConfiguration.PrimaryBorderThickness & "px; border-left-width: 0px;}"
                Case "lefthover"
                    borderWidth &= ".@ObjectName@ li.level0{border-top-width: 0px; border-right-width: 0px; border-bottom-width: 0px; border-left-width: 0px;}" &
                        ".@ObjectName@ li.level0:hover{border-top-width: 0px; border-right-width: 0px; border-bottom-width: 0px; border-left-width: " & menuConfiguration.PrimaryBorderThickness & "px;}"
            End Select


            ' The same mapping for submenu items through li:not(.level0). Both switches always
            ' run, so the primary and secondary rules end up concatenated.
            Select Case menuConfiguration.SecondaryBorderType
                Case "all"
                    borderWidth &= ".@ObjectName@ li:not(.level0){border-top-width: " & menuConfiguration.SecondaryBorderThickness & "px; border-right-width: " & menuConfiguration.SecondaryBorderThickness & "px; border-bottom-width: " & menuConfiguration.SecondaryBorderThickness & "px; border-left-width: " & menuConfiguration.SecondaryBorderThickness & "px;}"
                Case "none"
                    borderWidth &= ".@ObjectName@ li:not(.level0){border-top-width: 0px; border-right-width: 0px; border-bottom-width: 0px; border-left-width: 0px;}"
                Case "top"
                    borderWidth &= ".@ObjectName@ li:not(.level0){border-top-width: " & menuConfiguration.SecondaryBorderThickness & "px; border-right-width: 0px; border-bottom-width: 0px; border-left-width: 0px;}"
                Case "right"
                    borderWidth &= ".@ObjectName@ li:not(.level0){border-top-width: 0px; border-right-width: " & menuConfiguration.SecondaryBorderThickness & "px; border-bottom-width: 0px; border-left-width: 0px;}"
                Case "bottom"
                    borderWidth &= ".@ObjectName@ li:not(.level0){border-top-width: 0px; border-right-width: 0px; border-bottom-width: " & menuConfiguration.SecondaryBorderThickness & "px; border-left-width: 0px;}"
                Case "left"
                    borderWidth &= ".@ObjectName@ li:not(.level0){border-top-width: 0px; border-right-width: 0px; border-bottom-width: 0px; border-left-width: " & menuConfiguration.SecondaryBorderThickness & "px;}"
                Case "tophover"
                    borderWidth &= ".@ObjectName@ li:not(.level0){border-top-width: 0px; border-right-width: 0px; border-bottom-width: 0px; border-left-width: 0px;}" &
                                ".@ObjectName@ li:not(.level0):hover{border-top-width: " & menuConfiguration.SecondaryBorderThickness & "px; border-right-width: 0px; border-bottom-width: 0px; border-left-width: 0px;}"
                Case "righthover"
                    borderWidth &= ".@ObjectName@ li:not(.level0){border-top-width: 0px; border-right-width: 0px; border-bottom-width: 0px; border-left-width: 0px;}" &
                                ".@ObjectName@ li:not(.level0):hover{border-top-width: 0px; border-right-width: " & menuConfiguration.SecondaryBorderThickness & "px; border-bottom-width: 0px; border-left-width: 0px;}"
                Case "bottomhover"
                    borderWidth &= ".@ObjectName@ li:not(.level0){border-top-width: 0px; border-right-width: 0px; border-bottom-width: 0px; border-left-width: 0px;}" &
                                ".@ObjectName@ li:not(.level0):hover{border-top-width: 0px; border-right-width: 0px; border-bottom-width: " & menuConfiguration.SecondaryBorderThickness & "px; border-left-width: 0px;}"
                Case "lefthover"
                    borderWidth &= ".@ObjectName@ li:not(.level0){border-top-width: 0px; border-right-width: 0px; border-bottom-width: 0px; border-left-width: 0px;}" &
                                ".@ObjectName@ li:not(.level0):hover{border-top-width: 0px; border-right-width: 0px; border-bottom-width: 0px; border-left-width: " & menuConfiguration.SecondaryBorderThickness & "px;}"
            End Select

        End If

        Return borderWidth

    End Function

    ''' <summary>
    ''' Gère les bordures arrondies
    ''' </summary>
    ''' <param name="menuConfiguration"></param>
    Protected Function GetBorderRadiusStyleCSSString(menuConfiguration As MenuConfiguration) As String

        ' Returns an empty string for a missing configuration or for a Type other than horizontal
        ' or vertical. Corner values are inserted as raw configured text.
        Dim css As String = ""

        If Not IsNothing(menuConfiguration) Then
            Select Case menuConfiguration.Type

                Case "horizontal"
                    ' Top-level items form a row in a horizontal menu. "first" rounds the two left
                    ' corners of the first item and "last" the two right corners of the last item,
                    ' while the plain side styles round the two corners on that side of every
                    ' item.
                    Select Case menuConfiguration.PrimaryBorderRadiusStyle
                        Case "all"
                            css &= ".@ObjectName@ li.level0{border-top-right-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-bottom-right-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-bottom-left-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-top-left-radius: " & menuConfiguration.PrimaryRoundedCorners & "px;}"
                        Case "none"
                            css &= ".@ObjectName@ li.level0{border-top-right-radius: 0px; border-bottom-right-radius: 0px; border-bottom-left-radius: 0px; border-top-left-radius: 0px;}"
                        Case "top"
                            css &= ".@ObjectName@ li.level0{border-top-right-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-bottom-right-radius: 0px; border-bottom-left-radius: 0px; border-top-left-radius: " & menuConfiguration.PrimaryRoundedCorners & "px;}"
                        Case "right"
                            css &= ".@ObjectName@ li.level0{border-top-right-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-bottom-right-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-bottom-left-radius: 0px; border-top-left-radius: 0px;}"
                        Case "bottom"
                            css &= ".@ObjectName@ li.level0{border-top-right-radius: 0px; border-bottom-right-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-bottom-left-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-top-left-radius: 0px;}"
                        Case "left"
                            css &= ".@ObjectName@ li.level0{border-top-right-radius: 0px; border-bottom-right-radius: 0px; border-bottom-left-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-top-left-radius: " & menuConfiguration.PrimaryRoundedCorners & "px;}"
                        Case "first"
                            ' Zeroes all corners of every item first. The more specific
                            ' first-child rule then rounds only the outer corners of the first
                            ' item.
                            css &= ".@ObjectName@ li.level0{border-top-right-radius: 0px; border-bottom-right-radius: 0px; border-bottom-left-radius: 0px; border-top-left-radius: 0px;}" &
                                    ".@ObjectName@ li.level0:first-child{border-top-right-radius: 0px; border-bottom-right-radius: 0px; border-bottom-left-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-top-left-radius: " & menuConfiguration.PrimaryRoundedCorners & "px;}"
                        Case "last"
                            css &= ".@ObjectName@ li.level0{border-top-right-radius: 0px; border-bottom-right-radius: 0px; border-bottom-left-radius: 0px; border-top-left-radius: 0px;}" &
                                    ".@ObjectName@ li.level0:last-child{border-top-right-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-bottom-right-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-bottom-left-radius: 0px; border-top-left-radius: 0px;}"
                        Case "firstandlast"
                            css &= ".@ObjectName@ li.level0{border-top-right-radius: 0px; border-bottom-right-radius: 0px; border-bottom-left-radius: 0px; border-top-left-radius: 0px;}" &
                                    ".@ObjectName@ li.level0:first-child{border-top-right-radius: 0px; border-bottom-right-radius: 0px; border-bottom-left-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-top-left-radius: " & menuConfiguration.PrimaryRoundedCorners & "px;}" &
                                    ".@ObjectName@ li.level0:last-child{border-top-right-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-bottom-right-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-bottom-left-radius: 0px; border-top-left-radius: 0px;}"
                    End Select


                    ' Submenu items stack vertically even in a horizontal menu. Their first and
                    ' last styles therefore round the top corners of the first item and the bottom
                    ' corners of the last.
                    Select Case menuConfiguration.SecondaryBorderRadiusStyle
                        Case "all"
                            css &= ".@ObjectName@ li:not(.level0){border-top-right-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-bottom-right-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-bottom-left-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-top-left-radius: " & menuConfiguration.SecondaryRoundedCorners & "px;}"
                        Case "none"
                            css &= ".@ObjectName@ li:not(.level0){border-top-right-radius: 0px; border-bottom-right-radius: 0px; border-bottom-left-radius: 0px; border-top-left-radius: 0px;}"
                        Case "top"
                            css &= ".@ObjectName@ li:not(.level0){border-top-right-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-bottom-right-radius: 0px; border-bottom-left-radius: 0px; border-top-left-radius: " & menuConfiguration.SecondaryRoundedCorners & "px;}"
                        Case "right"
                            css &= ".@ObjectName@ li:not(.level0){border-top-right-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-bottom-right-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-bottom-left-radius: 0px; border-top-left-radius: 0px;}"
                        Case "bottom"
                            css &= ".@ObjectName@ li:not(.level0){border-top-right-radius: 0px; border-bottom-right-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-bottom-left-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-top-left-radius: 0px;}"
                        Case "left"
                            css &= ".@ObjectName@ li:not(.level0){border-top-right-radius: 0px; border-bottom-right-radius: 0px; border-bottom-left-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-top-left-radius: " & menuConfiguration.SecondaryRoundedCorners & "px;}"
                        Case "first"
                            css &= ".@ObjectName@ li:not(.level0){border-top-right-radius: 0px; border-bottom-right-radius: 0px; border-bottom-left-radius: 0px; border-top-left-radius: 0px;}" &
                                    ".@ObjectName@ li:not(.level0):first-child{border-top-right-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-bottom-right-radius: 0px; border-bottom-left-radius: 0px; border-top-left-radius: " & menuConfiguration.SecondaryRoundedCorners & "px;}"
                        Case "last"
                            css &= ".@ObjectName@ li:not(.level0){border-top-right-radius: 0px; border-bottom-right-radius: 0px; border-bottom-left-radius: 0px; border-top-left-radius: 0px;}" &
                                    ".@ObjectName@ li:not(.level0):last-child{border-top-right-radius: 0px; border-bottom-right-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-bottom-left-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-top-left-radius: 0px;}"
                        Case "firstandlast"
                            css &= ".@ObjectName@ li:not(.level0){border-top-right-radius: 0px; border-bottom-right-radius: 0px; border-bottom-left-radius: 0px; border-top-left-radius: 0px;}" &
                                    ".@ObjectName@ li:not(.level0):first-child{border-top-right-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-bottom-right-radius: 0px; border-bottom-left-radius: 0px; border-top-left-radius: " & menuConfiguration.SecondaryRoundedCorners & "px;}" &
                                    ".@ObjectName@ li:not(.level0):last-child{border-top-right-radius: 0px; border-bottom-right-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-bottom-left-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-top-left-radius: 0px;}"
                    End Select

                Case "vertical"
                    ' Top-level items are stacked in a vertical menu. Here "first" and "last"
                    ' round the top and bottom corners, as the submenu styles do, unlike the
                    ' horizontal branch.
                    Select Case menuConfiguration.PrimaryBorderRadiusStyle
                        Case "all"
                            css &= ".@ObjectName@ li.level0{border-top-right-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-bottom-right-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-bottom-left-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-top-left-radius: " & menuConfiguration.PrimaryRoundedCorners & "px;}"
                        Case "none"
                            css &= ".@ObjectName@ li.level0{border-top-right-radius: 0px; border-bottom-right-radius: 0px; border-bottom-left-radius: 0px; border-top-left-radius: 0px;}"
                        Case "top"
                            css &= ".@ObjectName@ li.level0{border-top-right-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-bottom-right-radius: 0px; border-bottom-left-radius: 0px; border-top-left-radius: " & menuConfiguration.PrimaryRoundedCorners & "px;}"
                        Case "right"
                            css &= ".@ObjectName@ li.level0{border-top-right-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-bottom-right-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-bottom-left-radius: 0px; border-top-left-radius: 0px;}"
                        Case "bottom"
                            css &= ".@ObjectName@ li.level0{border-top-right-radius: 0px; border-bottom-right-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-bottom-left-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-top-left-radius: 0px;}"
                        Case "left"
                            css &= ".@ObjectName@ li.level0{border-top-right-radius: 0px; border-bottom-right-radius: 0px; border-bottom-left-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-top-left-radius: " & menuConfiguration.PrimaryRoundedCorners & "px;}"
                        Case "first"
                            css &= ".@ObjectName@ li.level0{border-top-right-radius: 0px; border-bottom-right-radius: 0px; border-bottom-left-radius: 0px; border-top-left-radius: 0px;}" &
                                    ".@ObjectName@ li.level0:first-child{border-top-right-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-bottom-right-radius: 0px; border-bottom-left-radius: 0px; border-top-left-radius: " & menuConfiguration.PrimaryRoundedCorners & "px;}"
                        Case "last"
                            css &= ".@ObjectName@ li.level0{border-top-right-radius: 0px; border-bottom-right-radius: 0px; border-bottom-left-radius: 0px; border-top-left-radius: 0px;}" &
                                    ".@ObjectName@ li.level0:last-child{border-top-right-radius: 0px; border-bottom-right-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-bottom-left-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-top-left-radius: 0px;}"
                        Case "firstandlast"
                            ' With a single item, first-child and last-child match the same li.
                            ' The later last-child rule sets all four corners, so only the bottom
                            ' ones end up rounded.
                            css &= ".@ObjectName@ li.level0{border-top-right-radius: 0px; border-bottom-right-radius: 0px; border-bottom-left-radius: 0px; border-top-left-radius: 0px;}" &
                                    ".@ObjectName@ li.level0:first-child{border-top-right-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-bottom-right-radius: 0px; border-bottom-left-radius: 0px; border-top-left-radius: " & menuConfiguration.PrimaryRoundedCorners & "px;}" &
                                    ".@ObjectName@ li.level0:last-child{border-top-right-radius: 0px; border-bottom-right-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-bottom-left-radius: " & menuConfiguration.PrimaryRoundedCorners & "px; border-top-left-radius: 0px;}"
                    End Select

                    ' Submenu styles are the same as the submenu styles of the horizontal branch.
                    Select Case menuConfiguration.SecondaryBorderRadiusStyle
                        Case "all"
                            css &= ".@ObjectName@ li:not(.level0){border-top-right-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-bottom-right-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-bottom-left-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-top-left-radius: " & menuConfiguration.SecondaryRoundedCorners & "px;}"
                        Case "none"
                            css &= ".@ObjectName@ li:not(.level0){border-top-right-radius: 0px; border-bottom-right-radius: 0px; border-bottom-left-radius: 0px; border-top-left-radius: 0px;}"
                        Case "top"
                            css &= ".@ObjectName@ li:not(.level0){border-top-right-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-bottom-right-radius: 0px; border-bottom-left-radius: 0px; border-top-left-radius: " & menuConfiguration.SecondaryRoundedCorners & "px;}"
                        Case "right"
                            css &= ".@ObjectName@ li:not(.level0){border-top-right-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-bottom-right-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-bottom-left-radius: 0px; border-top-left-radius: 0px;}"
                        Case "bottom"
                            css &= ".@ObjectName@ li:not(.level0){border-top-right-radius: 0px; border-bottom-right-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-bottom-left-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-top-left-radius: 0px;}"
                        Case "left"
                            css &= ".@ObjectName@ li:not(.level0){border-top-right-radius: 0px; border-bottom-right-radius: 0px; border-bottom-left-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-top-left-radius: " & menuConfiguration.SecondaryRoundedCorners & "px;}"
                        Case "first"
                            css &= ".@ObjectName@ li:not(.level0){border-top-right-radius: 0px; border-bottom-right-radius: 0px; border-bottom-left-radius: 0px; border-top-left-radius: 0px;}" &
                                    ".@ObjectName@ li:not(.level0):first-child{border-top-right-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-bottom-right-radius: 0px; border-bottom-left-radius: 0px; border-top-left-radius: " & menuConfiguration.SecondaryRoundedCorners & "px;}"
                        Case "last"
                            css &= ".@ObjectName@ li:not(.level0){border-top-right-radius: 0px; border-bottom-right-radius: 0px; border-bottom-left-radius: 0px; border-top-left-radius: 0px;}" &
                                    ".@ObjectName@ li:not(.level0):last-child{border-top-right-radius: 0px; border-bottom-right-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-bottom-left-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-top-left-radius: 0px;}"
                        Case "firstandlast"
                            css &= ".@ObjectName@ li:not(.level0){border-top-right-radius: 0px; border-bottom-right-radius: 0px; border-bottom-left-radius: 0px; border-top-left-radius: 0px;}" &
                                    ".@ObjectName@ li:not(.level0):first-child{border-top-right-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-bottom-right-radius: 0px; border-bottom-left-radius: 0px; border-top-left-radius: " & menuConfiguration.SecondaryRoundedCorners & "px;}" &
                                    ".@ObjectName@ li:not(.level0):last-child{border-top-right-radius: 0px; border-bottom-right-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-bottom-left-radius: " & menuConfiguration.SecondaryRoundedCorners & "px; border-top-left-radius: 0px;}"
                    End Select

            End Select

        End If

        Return css

    End Function

    ''' <summary>
    ''' Reads the em size in the font's own unit and then disposes the font through Using, so the
    ''' caller must not touch that font afterwards. Every caller in this class passes the result of
    ''' CreateFont directly.
    ''' </summary>
    Private Shared Function GetFontSize(font As System.Drawing.Font) As Single
        Using font
            Return font.Size
        End Using
    End Function

End Class
