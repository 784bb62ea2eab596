Imports System.Resources
Imports System.Collections
Imports LMSimpleMenu.Model

''' <summary>
''' Supplies choice lists whose Text comes from the LMSimpleMenu.strings resources and whose Value
''' is a fixed identifier that does not depend on the language.
''' </summary>
Public Module MenuRessourceManager
    ''' <summary>
    ''' The base name must match the embedded resource name, or every lookup fails.
    ''' </summary>
    Private m_ResMan As ResourceManager = New ResourceManager("LMSimpleMenu.strings", GetType(MenuRessourceManager).Assembly)

    ''' <summary>
    ''' A new list is built on each call, so callers can bind or change it without affecting other
    ''' callers.
    ''' </summary>
    Public Function GetMenuTypes() As ArrayList
        ' Each entry's Text is fetched from the resources when this runs, using the current
        ' thread's UI culture, so a list built before a culture change keeps the old language.
        Dim menutypes As New ArrayList()
        ' The list was created on the line above, so its count is zero here and the entries are
        ' added on every call.
        If (menutypes.Count = 0) Then
            'MenuTypes
            menutypes.Add(New MenuType(m_ResMan.GetString("RES_MENUTYPE_HORIZONTAL"), "horizontal"))
            ' Entries keep the order they are added in, so index 0 is horizontal and index 1 is
            ' vertical.
            menutypes.Add(New MenuType(m_ResMan.GetString("RES_MENUTYPE_VERTICAL"), "vertical"))
        End If

        ' The ArrayList is untyped, so callers must cast each item back to MenuType to reach its
        ' Text and Value.
        Return menutypes
    End Function

    ''' <summary>
    ''' Builds four AnimationType entries the same way GetMenuTypes builds its list, each pairing a
    ''' resource-driven Text with a fixed lowercase Value.
    ''' </summary>
    Public Function GetAnimationTypes() As ArrayList
        Dim menutypes As New ArrayList()
        If (menutypes.Count = 0) Then
            'AnimationTypes
            menutypes.Add(New AnimationType(m_ResMan.GetString("RES_ANIMATIONTYPE_NONE"), "none"))
            ' If a key is absent from the resources, GetString returns Nothing, so that entry gets
            ' a Text of Nothing rather than raising an error.
            menutypes.Add(New AnimationType(m_ResMan.GetString("RES_ANIMATIONTYPE_FADE"), "fade"))
            menutypes.Add(New AnimationType(m_ResMan.GetString("RES_ANIMATIONTYPE_REVEAL"), "reveal"))
            menutypes.Add(New AnimationType(m_ResMan.GetString("RES_ANIMATIONTYPE_3DANIMATION"), "3danimation"))
        End If

        Return menutypes
    End Function

    ''' <summary>
    ''' Returns five SelectType entries in this order: none first, then the two straight directions,
    ''' then the two diagonal ones.
    ''' </summary>
    Public Function GetGradientTypes() As ArrayList
        Dim menutypes As New ArrayList()
        If (menutypes.Count = 0) Then
            'GradientTypes
            menutypes.Add(New SelectType(m_ResMan.GetString("RES_GRADIENTTYPE_NONE"), "none"))
            menutypes.Add(New SelectType(m_ResMan.GetString("RES_GRADIENTTYPE_VERTICAL"), "vertical"))
            menutypes.Add(New SelectType(m_ResMan.GetString("RES_GRADIENTTYPE_HORIZONTAL"), "horizontal"))
            menutypes.Add(New SelectType(m_ResMan.GetString("RES_GRADIENTTYPE_DIAGONALTLBR"), "diagonaltlbr"))
            menutypes.Add(New SelectType(m_ResMan.GetString("RES_GRADIENTTYPE_DIAGONALBLTR"), "diagonalbltr"))
        End If
        ' As with the other lists, a new ArrayList is returned on each call, so sorting or
        ' removing items here does not affect later calls.
        Return menutypes
    End Function

    ''' <summary>
    ''' Returns ten SelectType entries: the first six are plain border options and the last four are
    ''' hover variants of the four sides.
    ''' </summary>
    Public Function GetBorderTypes() As ArrayList
        Dim menutypes As New ArrayList()
        If (menutypes.Count = 0) Then
            'BorderTypes
            menutypes.Add(New SelectType(m_ResMan.GetString("RES_BORDER_ALL"), "all"))
            menutypes.Add(New SelectType(m_ResMan.GetString("RES_BORDER_NONE"), "none"))
            menutypes.Add(New SelectType(m_ResMan.GetString("RES_BORDER_TOP"), "top"))
            menutypes.Add(New SelectType(m_ResMan.GetString("RES_BORDER_RIGHT"), "right"))
            menutypes.Add(New SelectType(m_ResMan.GetString("RES_BORDER_BOTTOM"), "bottom"))
            menutypes.Add(New SelectType(m_ResMan.GetString("RES_BORDER_LEFT"), "left"))
            menutypes.Add(New SelectType(m_ResMan.GetString("RES_BORDER_TOPHOVER"), "tophover"))
            menutypes.Add(New SelectType(m_ResMan.GetString("RES_BORDER_RIGHTHOVER"), "righthover"))
            menutypes.Add(New SelectType(m_ResMan.GetString("RES_BORDER_BOTTOMHOVER"), "bottomhover"))
            menutypes.Add(New SelectType(m_ResMan.GetString("RES_BORDER_LEFTHOVER"), "lefthover"))
        End If

        Return menutypes
    End Function

    ''' <summary>
    ''' Returns nine SelectType entries; several Values, such as all, none and top, are the same
    ''' strings as in GetBorderTypes but belong to a separate choice list.
    ''' </summary>
    Public Function GetBorderRadiusTypes() As ArrayList
        Dim menutypes As New ArrayList()
        If (menutypes.Count = 0) Then
            'BorderRadiusTypes
            menutypes.Add(New SelectType(m_ResMan.GetString("RES_BORDERRADIUS_ALL"), "all"))
            menutypes.Add(New SelectType(m_ResMan.GetString("RES_BORDERRADIUS_FIRSTANDLAST"), "firstandlast"))
            menutypes.Add(New SelectType(m_ResMan.GetString("RES_BORDERRADIUS_FIRST"), "first"))
            menutypes.Add(New SelectType(m_ResMan.GetString("RES_BORDERRADIUS_LAST"), "last"))
            menutypes.Add(New SelectType(m_ResMan.GetString("RES_BORDERRADIUS_NONE"), "none"))
            menutypes.Add(New SelectType(m_ResMan.GetString("RES_BORDERRADIUS_TOP"), "top"))
            menutypes.Add(New SelectType(m_ResMan.GetString("RES_BORDERRADIUS_RIGHT"), "right"))
            menutypes.Add(New SelectType(m_ResMan.GetString("RES_BORDERRADIUS_BOTTOM"), "bottom"))
            menutypes.Add(New SelectType(m_ResMan.GetString("RES_BORDERRADIUS_LEFT"), "left"))
        End If

        Return menutypes
    End Function

    ''' <summary>
    ''' Text here does not change with the UI culture, and no resource lookup is involved, so
    ''' missing resource keys cannot affect these entries.
    ''' </summary>
    Public Function GetPresetStyles() As ArrayList
        Dim menutypes As New ArrayList()

        If (menutypes.Count = 0) Then
            ' These display names are not read from resources, so they are the same in every
            ' language.
            menutypes.Add(New SelectType("Miami", "miami"))
            menutypes.Add(New SelectType("Square", "square"))
            menutypes.Add(New SelectType("Trenzechen", "trenzechen"))
            menutypes.Add(New SelectType("Prescience", "prescience"))
            menutypes.Add(New SelectType("Manganese", "manganese"))
            menutypes.Add(New SelectType("Dedimus", "dedimus"))
            menutypes.Add(New SelectType("Nival", "nival"))
            menutypes.Add(New SelectType("Sacsyfrage", "sacsyfrage"))
            menutypes.Add(New SelectType("Oleaster", "oleaster"))
            menutypes.Add(New SelectType("Hysterix", "hysterix"))
        End If
        ' Ten entries are returned in the order added, and each Value is the lowercase form of its
        ' Text.
        Return menutypes
    End Function
End Module
