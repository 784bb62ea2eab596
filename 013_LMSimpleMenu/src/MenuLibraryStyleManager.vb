' Loads every JSON menu style template from a folder next to the executable once, when the manager
' is constructed, and then serves them by name. Each file becomes a MenuStyle built from its file
' name without extension and its full text. The getters only read the resulting dictionary, so
' files added later are not seen.
Imports System.IO
Imports LMSimpleMenu.Model
Imports LMWebCreatorCommon.Library
Imports LMWebCreatorCommon.Library.Materials
Imports Newtonsoft.Json

Public Class MenuLibraryStyleManager
    Protected ReadOnly extension As String = ".json"
    ''' <summary>
    ''' Resolved from the running executable's location when each instance is created, not from the
    ''' current directory.
    ''' </summary>
    Protected ReadOnly libraryLocation As String = Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "Lib\Materials\SimpleMenuTemplates")

    Protected menuStyles As Dictionary(Of String, MenuStyle)


    Public Sub New()
        LoadAllStylesFromDisk()
    End Sub

    Public Function GetMenuStyles() As List(Of MenuStyle)
        Return menuStyles.Values.ToList
    End Function

    Protected Sub LoadAllStylesFromDisk()
        ' The dictionary is created before the folder check, so a missing folder leaves an empty
        ' collection and the getters return empty lists rather than failing.
        menuStyles = New Dictionary(Of String, MenuStyle)
        If IO.Directory.Exists(libraryLocation) = False Then
            Return
        End If

        Dim jsons = IO.Directory.EnumerateFiles(libraryLocation, "*" + ".json")
        For Each filename As String In jsons
            Dim json As String = IO.File.ReadAllText(filename)
            Dim menuStyle = New MenuStyle(IO.Path.GetFileNameWithoutExtension((filename)), json)
            menuStyles.Add(menuStyle.Name, menuStyle)
        Next
    End Sub

    Public Function GetAvailableStylesName() As List(Of String)
        Return menuStyles.Keys.ToList()
    End Function

    Public Function HasStyle(name As String) As Boolean
        Return menuStyles.ContainsKey(name)
    End Function

    Public Function GetMenuStyle(name As String) As MenuStyle
        If menuStyles.ContainsKey(name) Then
            Return menuStyles.Item(name)
        Else
            Return Nothing
        End If
    End Function

End Class
