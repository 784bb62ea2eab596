Imports System.Drawing
Imports LMHYPMENUWRP11
Imports LMHypKernelWrp11

Module VBHelpers

    ''' Borders definitions
    Public Const TS_ENGRAVED = 0
    Public Const TS_NONE = 1
    Public Const TS_EMBOSSED = 2

    ''' <summary>
    ''' Creates a font from a Garlevan's mnu structure definition
    ''' </summary>
    ''' <param name="hwnd">The handle of the current window</param>
    ''' <param name="lang">Web creator interface language (ISO 639-1) </param>
    ''' <param name="slang">Web creator interface subcode language (ISO 3166-1 alpha-2)</param>
    ''' <param name="lbl">Garlevan Menu's label</param>
    ''' <returns>the created font</returns>
    Public Function ChooseFont(ByVal kernel As CLMKernel, ByVal hwnd As System.IntPtr, ByVal lang As String, ByVal slang As String, ByVal lbl As CLMLabel) As Font
        Dim thefont As Font = Nothing
        Dim fontSize As Long
        Dim red, green, blue As Long
        Dim black As Boolean
        Dim macolors As Array 'custom colours in the dialog
        Dim ChangementCouleurVB As Integer

        lbl.getFont(fontSize)
        lbl.getTextColor(red, green, blue, black)

        ' The kernel's custom colours seed the dialog and are saved back only when it returns
        ' nonzero.
        kernel.GetCustomColors(macolors)

        ChangementCouleurVB = kernel.LMChooseFontMenuV4(hwnd, fontSize, macolors, red, green, blue, lang, slang)

        ' Nonzero means the dialog changed something; the black flag read above is passed back
        ' unchanged.
        If (ChangementCouleurVB <> 0) Then
            kernel.SetCustomColors(macolors)
            lbl.setTextColor(CByte(red), CByte(green), CByte(blue), black)
        End If
        ' Callers always get Nothing here; the dialog acts only through lbl and the kernel.
        ChooseFont = thefont
    End Function

End Module
