' Declares an empty class inside a named region; it has no members.
#Region "CMenuITEM enginecollectionConverter"

Class CMenuItemEnginCollection
End Class
#End Region
