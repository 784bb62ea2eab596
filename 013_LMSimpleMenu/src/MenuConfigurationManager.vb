Imports System.IO
Imports LMSimpleMenu.Model
Imports Newtonsoft.Json

''' <summary>
''' Keeps menu configurations in a cache keyed by name and stores each one in WorkingDirectory as
''' name.json plus name.branch.
''' </summary>
Public Class MenuConfigurationManager
    Protected ReadOnly extension As String = ".json"
    Protected ReadOnly branchExtension As String = ".branch"
    Protected kernel As LMHypKernelWrp11.CLMKernel

    ''' <summary>
    ''' An entry can exist here with no file on disk, since CreateConfiguration and GetConfiguration
    ''' can cache a default without saving it.
    ''' </summary>
    Protected cache As New Dictionary(Of String, MenuConfiguration)

    Public Sub New(kernel As LMHypKernelWrp11.CLMKernel)
        Me.kernel = kernel
    End Sub

    Public ReadOnly Property FileExtension As String
        Get
            Return extension
        End Get
    End Property

    Public ReadOnly Property WorkingDirectory As String
        Get
            ' Every read of this property creates the Menu folder if it is missing, so building
            ' any file path also creates the folder.
            Dim dirPath = System.IO.Path.Combine(kernel.ScnPath, "Menu")
            If (Not IO.Directory.Exists(dirPath)) Then
                IO.Directory.CreateDirectory(dirPath)
            End If
            Return dirPath
        End Get
    End Property


    ''' <summary>
    ''' Only the in-memory entries are dropped; files on disk are left as they are, and unsaved
    ''' changes are lost.
    ''' </summary>
    Public Sub ClearCache(Optional saveCacheBeforeRelease As Boolean = False)
        cache.Clear()
    End Sub

    ''' <summary>
    ''' Loads a MenuConfiguration. 
    ''' Loads the file from disk if the configuration is not in cache
    ''' </summary>
    ''' <param name="name">Name of the configuration</param>
    ''' <returns>MenuConfiguration object from file</returns>
    Public Function GetConfiguration(name As String, Optional createDefaultIfNotFound As Boolean = False) As MenuConfiguration
        ' A cached entry is returned even if the file on disk has changed since it was loaded.
        If cache.ContainsKey(name) Then
            Return cache.Item(name)
        Else
            ' LoadConfigurationFromFile adds what it reads to the cache, so only the default case
            ' below adds an entry here. A missing file with createDefaultIfNotFound False returns
            ' Nothing and caches nothing.
            Dim objFromFile = LoadConfigurationFromFile(name)
            If IsNothing(objFromFile) AndAlso createDefaultIfNotFound Then
                ' The default is cached but not written to disk.
                objFromFile = MenuConfigurationFactory.CreateDefaultConfiguration(kernel)
                cache.Add(name, objFromFile)
            End If
            Return objFromFile
        End If
    End Function

    ''' <summary>
    ''' Creates a MenuConfiguration. 
    ''' If the configuration already exists, the cached one is returned
    ''' If saveToDisk is set to true, it will save the default configuration to disk in the process
    ''' </summary>
    ''' <param name="name">Name of the configuration</param>
    ''' <returns>MenuConfiguration object from file</returns>
    Public Function CreateConfiguration(name As String, Optional saveToDisk As Boolean = False) As MenuConfiguration
        If cache.ContainsKey(name) Then
            Return cache.Item(name)
        Else
            Dim defaultMenu = MenuConfigurationFactory.CreateDefaultConfiguration(kernel)
            If saveToDisk Then
                ' Only the JSON file is written here; no .branch file is created.
                Dim filename = Path.Combine(WorkingDirectory, name + extension)
                Dim json = JsonConvert.SerializeObject(defaultMenu)
                File.WriteAllText(filename, json)
            End If
            cache.Add(name, defaultMenu)
            Return defaultMenu
        End If
    End Function

    ''' <summary>
    ''' Checks if the cached version of the Menu configuration is synced with the file on disk
    ''' </summary>
    ''' <param name="name">Name of the configuration</param>
    ''' <returns>true if the configuration file is the same as the one in cache</returns>
    Public Function IsCacheSynced(name As String) As Boolean
        Dim filename = Path.Combine(WorkingDirectory, name + extension)
        If Not File.Exists(filename) Then Return False
        ' With no cache entry, the next load reads the file, so the two cannot differ.
        If Not cache.ContainsKey(name) Then Return True 'Return True if the cache hasn't been loaded
        Dim fromDisk = File.ReadAllText(filename)
        ' This is an exact text comparison, so it only matches a file written with the same
        ' serializer settings, as SaveConfigurationToFile does.
        Dim fromCache = JsonConvert.SerializeObject(cache.Item(name))
        Return fromCache = fromDisk
    End Function

    ''' <summary>
    ''' Removes the cached configuration
    ''' </summary>
    ''' <param name="name">Name of the configuration</param>
    Public Sub ReleaseConfiguration(name As String)
        If cache.ContainsKey(name) Then
            cache.Remove(name)
        End If
    End Sub

    ''' <summary>
    ''' Replaces the configuration in cache
    ''' </summary>
    ''' <param name="name">Name of the configuration</param>
    ''' <param name="config">New configuration</param>
    Public Sub UpdateConfiguration(name As String, config As MenuConfiguration)
        ' Does nothing when the name is not cached; it never adds an entry.
        If cache.ContainsKey(name) Then cache.Item(name) = config
    End Sub

    ''' <summary>
    ''' Renames the configuration and both the branches and configuration file
    ''' </summary>
    ''' <param name="oldName">Old name of the configuration</param>
    ''' <param name="newName">New name of the configuration</param>
    Public Sub RenameConfiguration(oldName As String, newName As String)
        If (cache.ContainsKey(oldName)) Then
            cache.RenameKey(oldName, newName)
        End If
        Dim oldNameConfig = Path.Combine(WorkingDirectory, oldName + extension)
        Dim newNameConfig = Path.Combine(WorkingDirectory, newName + extension)
        ' A file is moved only when the new name is still free; otherwise the old file stays where
        ' it is.
        If (File.Exists(oldNameConfig) And File.Exists(newNameConfig) = False) Then
            File.Move(oldNameConfig, newNameConfig)
        End If

        Dim oldNameBranch = Path.Combine(WorkingDirectory, oldName + branchExtension)
        Dim newNameBranch = Path.Combine(WorkingDirectory, newName + branchExtension)
        If (File.Exists(oldNameBranch) And File.Exists(newNameBranch) = False) Then
            File.Move(oldNameBranch, newNameBranch)
        End If
    End Sub

    ''' <summary>
    ''' Deletes the configuration (JSON and Branches), you can still get it back by calling GetConfiguration but the deletion from disk will be impactful
    ''' </summary>
    ''' <param name="name">name of the configuration to be deleted</param>
    Public Sub DeleteConfiguration(name As String)
        If cache.ContainsKey(name) Then cache.Remove(name)
        Dim configPath = Path.Combine(WorkingDirectory, name + extension)
        Dim branchePath = Path.Combine(WorkingDirectory, name + branchExtension)
        If File.Exists(configPath) Then File.Delete(configPath)
        If File.Exists(branchePath) Then File.Delete(branchePath)
    End Sub

    ''' <summary>
    ''' Saves the configuration in the JSON file and the branches in the .branch file (KF11 Format)
    ''' If no config is set, the cached version is used instead
    ''' </summary>
    ''' <param name="name">Name of the configuration to be saved</param>
    ''' <param name="config">Configuration file</param>
    Public Sub SaveConfigurationToFile(name As String, Optional config As MenuConfiguration = Nothing)


        ' Either config must be given or the name must be cached, because config is used below
        ' without a check.
        If IsNothing(config) And cache.ContainsKey(name) Then
            config = cache.Item(name)
        End If

        'Saving the MenuConfiguration in the JSON file
        Dim configPath = Path.Combine(WorkingDirectory, name + extension)
        Dim json = JsonConvert.SerializeObject(config)
        File.WriteAllText(configPath, json)

        'Saving the branches in the .branch file
        Dim branchePath = Path.Combine(WorkingDirectory, name + branchExtension)
        ' File.Create truncates an existing .branch file. Branches are written depth first, each
        ' parent before its children, so loading must walk a tree of the same shape in the same
        ' order.
        Dim fio As IO.FileStream = File.Create(branchePath)

        Try
            RecursiveSaveBranches(config.Elements, fio)
        Finally
            fio.Close()
        End Try

        'Setting the cached version to be the same as the disk version
        cache(name) = JsonConvert.DeserializeObject(Of MenuConfiguration)(json)
        RecursiveBranchCopy(cache(name).Elements, config.Elements)
    End Sub

    Public Function GetAllConfigurations() As IList(Of String)
        Dim jsons = IO.Directory.EnumerateFiles(WorkingDirectory, "*" + extension)
        Dim fromFiles = jsons.Select(Function(filename) IO.Path.GetFileNameWithoutExtension(filename))

        ' Union removes duplicate names and also includes cached configurations that have not been
        ' saved yet.
        Return fromFiles.Union(cache.Keys.ToList()).ToList
    End Function

    ''' <summary>
    ''' Loads the file from disk and deserialize it in a MenuConfiguration object. 
    ''' Then returns the MenuConfiguration object after adding it to cache
    ''' </summary>
    ''' <param name="name">Name of the file to be loaded</param>
    ''' <returns>The MenuConfiguration object</returns>
    Protected Function LoadConfigurationFromFile(name As String) As MenuConfiguration
        Dim configPath = Path.Combine(WorkingDirectory, name + extension)
        ' A missing file returns Nothing without touching the cache.
        If File.Exists(configPath) = False Then Return Nothing
        Dim json = File.ReadAllText(configPath)

        Dim obj = JsonConvert.DeserializeObject(Of MenuConfiguration)(json)
        If (obj IsNot Nothing) Then obj.FixMissingValues()
        ' Add throws if the name is already cached; GetConfiguration only calls this after a cache
        ' miss.
        cache.Add(name, obj)
        Return obj
    End Function


    ''' <summary>
    ''' Works only for a configuration that is already cached; otherwise it returns Nothing. If the
    ''' .branch file is missing, an empty one is created, branches are filled from the JSON fields,
    ''' and both files are then saved.
    ''' </summary>
    Public Function LoadBranchesConfigurationFromFile(ByRef element As OBJSimpleMenu) As MenuConfiguration

        Dim name = element.MenuInstance.Name
        If (Not cache.ContainsKey(name)) Then Return Nothing

        Dim config = cache.Item(name)
        Dim branchePath = Path.Combine(WorkingDirectory, name + branchExtension)
        Dim alreadyExists As Boolean = False
        If (File.Exists(branchePath) = False) Then
            File.Create(branchePath).Close()
            ' This flag is True when the file has just been created, not when it was already
            ' there.
            alreadyExists = True
        End If

        Dim fio As IO.FileStream = File.OpenRead(branchePath)
        Try
            RecursiveLoadBranches(element, config.Elements, fio, alreadyExists)
        Finally
            fio.Close()
        End Try

        If alreadyExists Then SaveConfigurationToFile(element.MenuInstance.Name, config)
        Return config
    End Function
    Public Sub RecursiveSaveBranches(ByRef elements As List(Of MenuElement), ByRef fio As KernFileIO.KernFileIO)
        For Each elem In elements
            elem.Branch.SaveEx(fio.hfile)
            RecursiveSaveBranches(elem.Children, fio)
        Next
    End Sub

    Public Sub RecursiveSaveBranches(ByRef elements As List(Of MenuElement), ByRef filestream As IO.FileStream)

        For Each elem In elements
            elem.Branch.SaveEx(CInt(filestream.Handle))
            RecursiveSaveBranches(elem.Children, filestream)
        Next
    End Sub

    ''' <summary>
    ''' Uses this manager's kernel; the KernFileIO overload uses the kernel of obj instead.
    ''' </summary>
    Protected Sub RecursiveLoadBranches(ByRef element As OBJSimpleMenu, ByRef elements As List(Of MenuElement), ByRef filestream As IO.FileStream, Optional useJsonData As Boolean = False)
        For Each elem In elements
            elem.Branch = New LMHypKernelWrp11.CLMBranch()
            elem.Branch.SetKernel(kernel)

            elem.Branch.SetForceRoot(True) 'Make sure not to change menu element position
            If useJsonData Then
                'Default to using json data if no section if found for a menu element 
                elem.Branch.LinkTo = elem.RelatifLink
                elem.Branch.Title = elem.Title
                elem.Branch.BrowserWindowName = elem.Cible
                elem.Branch.delay = elem.Delay
            Else
                ' Each element reads its section in the order SaveEx wrote it, so the element tree
                ' must match the one that was saved.
                elem.Branch.LoadEx(CInt(filestream.Handle), element.ObjectName)
            End If


            RecursiveLoadBranches(element, elem.Children, filestream, useJsonData)
        Next
    End Sub

    Public Sub RecursiveLoadBranches(ByRef obj As OBJSimpleMenu, ByRef elements As List(Of MenuElement), ByRef fio As KernFileIO.KernFileIO, Optional useJsonData As Boolean = False)
        For Each elem In elements
            elem.Branch = New LMHypKernelWrp11.CLMBranch()
            elem.Branch.SetKernel(obj.GetKernel())

            elem.Branch.SetForceRoot(True) 'Make sure not to change menu element position
            If useJsonData Then
                'Default to using json data if no section if found for a menu element 
                elem.Branch.LinkTo = elem.RelatifLink
                elem.Branch.Title = elem.Title
                elem.Branch.BrowserWindowName = elem.Cible
                elem.Branch.delay = elem.Delay
            Else
                elem.Branch.LoadEx(fio.hfile, obj.ObjectName)
            End If

            RecursiveLoadBranches(obj, elem.Children, fio, useJsonData)
        Next
    End Sub
    Public Sub RecursiveBranchCopy(ByRef elements As List(Of MenuElement), ByRef elementsToCopy As List(Of MenuElement))

        ' An empty source leaves the branches of elements unchanged.
        If Not elementsToCopy.Any Then Return

        ' Elements are paired by index, so elementsToCopy needs at least as many items as elements
        ' at every level.
        For i As Integer = 0 To elements.Count - 1
            elements(i).Branch = New LMHypKernelWrp11.CLMBranch()
            elementsToCopy(i).Branch.CopyTo(elements(i).Branch)
            RecursiveBranchCopy(elements(i).Children, elementsToCopy(i).Children)
        Next
    End Sub
End Class
