' Tracks which menu objects share each named menu instance and keeps their shared configuration in
' step. cacheInstances maps an instance name to the objects using it, and the configuration
' manager created when Kernel is set stores the configurations under the same names. Objects
' report their life cycle through LoadedElement, ChangedElement, SavedElement and DisposedElement.
' Switching, creating, renaming, deleting and resetting instances update both the map and the
' stored configuration. Kernel must be set, directly or through LoadedElement or SavedElement,
' before any other member uses the configuration manager.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Text
Imports LMHypKernelWrp11

Public Class MenuInstanceManager


    ''' <summary>
    ''' This is a placeholder instance name. An empty configuration is saved under it whenever
    ''' Kernel is set, and deleted instances move their objects to it.
    ''' </summary>
    Public ReadOnly BidonInstanceName As String = "_bidon_"
    Protected Shared _instance As MenuInstanceManager


    Private m_kernel As CLMKernel
    Protected menuConfigurationManager As MenuConfigurationManager
    Public Property Kernel As CLMKernel
        Get
            Return m_kernel
        End Get
        Set(value As CLMKernel)
            m_kernel = value
            menuConfigurationManager = New MenuConfigurationManager(Kernel)

            Me.menuConfigurationManager.SaveConfigurationToFile(BidonInstanceName, MenuConfigurationFactory.CreateEmptyConfiguration())
        End Set
    End Property

    Protected Sub New(kernel As CLMKernel)
        If Not IsNothing(kernel) Then
            Me.Kernel = kernel
        End If
    End Sub

    Public Function GetMenuConfigurationManager() As MenuConfigurationManager
        Return menuConfigurationManager
    End Function

    'Singleton Pattern
    Protected Shared ReadOnly _lock As New Object()
    ''' <summary>
    ''' The kernel argument only counts on the first call, which creates the object; later calls
    ''' ignore it. An object created with Nothing has no configuration manager until Kernel is set.
    ''' </summary>
    Public Shared ReadOnly Property Instance(Optional kernel As CLMKernel = Nothing) As MenuInstanceManager
        Get
            SyncLock _lock
                If _instance Is Nothing Then _instance = New MenuInstanceManager(kernel)
            End SyncLock
            Return _instance
        End Get
    End Property
    Public Function GetAvailableInstance(Optional dontIncludeBidonInstance As Boolean = False) As IList(Of String)
        Dim instances = menuConfigurationManager.GetAllConfigurations()
        ' Union removes duplicates, so a name that is both stored and in use appears once.
        instances = instances.Union(cacheInstances.Keys.ToList()).ToList()
        If (dontIncludeBidonInstance) Then
            Call instances.Remove(BidonInstanceName)
        End If
        Return instances
    End Function
    ''' <summary>
    ''' Only drops the shared reference, so the next Instance call builds a fresh manager with an
    ''' empty map.
    ''' </summary>
    Public Shared Sub ClearCache()
        If Not _instance Is Nothing Then
            _instance = Nothing
        End If
    End Sub
    Public Sub InternalClearCache()
        Me.cacheInstances.Clear()
        Me.menuConfigurationManager.ClearCache(False)
    End Sub
    Public Sub UpdateElementIDToVersion10_1_0_12Format(ByRef element As Model.MenuElement)
        ' \w+ is greedy but must be followed by _MenuItem, so the word part before the last
        ' _MenuItem is replaced. For example, menu1_MenuItem3 becomes @ObjectName@_MenuItem3.
        ' Children at any depth get the same rewrite through recursion.
        Dim regExFind = "\w+_MenuItem"
        Dim regExRepl = "@ObjectName@_MenuItem"
        element.ID = Text.RegularExpressions.Regex.Replace(element.ID, regExFind, regExRepl)

        For i As Integer = 0 To element.Children.Count - 1
            Dim er = element.Children.ElementAt(i)
            UpdateElementIDToVersion10_1_0_12Format(er)
        Next
    End Sub
    Public Sub LoadedElement(element As OBJSimpleMenu, Optional createDefaultIfNotFound As Boolean = True)
        If IsNothing(Kernel) Then
            Kernel = element.GetKernel()
        End If
        Dim configuration = menuConfigurationManager.GetConfiguration(element.MenuInstance.Name, createDefaultIfNotFound)

        'Fix menu id in config
        If m_kernel.GetCurPageVersion() <= m_kernel.VersionStringToDouble("10.1.0.11") Then
            For i As Integer = 0 To configuration.Elements.Count - 1
                Dim el = configuration.Elements.ElementAt(i)
                UpdateElementIDToVersion10_1_0_12Format(el)
            Next

        End If

        If (IsNothing(configuration)) Then configuration = menuConfigurationManager.CreateConfiguration(element.MenuInstance.Name, False)

        ' The element receives whatever LoadBranchesConfigurationFromFile returns for it.
        configuration = menuConfigurationManager.LoadBranchesConfigurationFromFile(element)

        element.MenuConfiguration = configuration

        ' A stored size is applied only when sizes are kept in step and both dimensions are
        ' positive. A stored 200 x 40 resizes an element of 180 x 40, while a stored width of 0
        ' leaves the element as it is.
        If configuration.KeepSameSizeInAllInstances AndAlso configuration.Width > 0 AndAlso configuration.Height > 0 Then
            If configuration.Width <> element.m_objectwrp.w Or configuration.Height <> element.m_objectwrp.h Then

                element.m_objectwrp.w = configuration.Width
                element.m_objectwrp.h = configuration.Height
            End If
        End If

        ' Registers the element under its name once, so loading it again adds no duplicate.
        If Not cacheInstances.ContainsKey(element.MenuInstance.Name) Then
            cacheInstances.Add(element.MenuInstance.Name, New List(Of OBJSimpleMenu))
        End If

        If Not cacheInstances(element.MenuInstance.Name).Contains(element) Then
            cacheInstances(element.MenuInstance.Name).Add(element)
        End If

    End Sub

    Public Sub LoadedElementFromUndo(element As OBJSimpleMenu)
        Dim name = element.MenuInstance.Name
        ' For an untracked name, the element's own configuration is written first so that
        ' LoadedElement reads it back.
        If Not cacheInstances.ContainsKey(name) Then
            menuConfigurationManager.SaveConfigurationToFile(name, element.MenuConfiguration)
            LoadedElement(element, True)
        End If
        EnsureCacheWellOrdered()
        ChangedElement(element, True)
    End Sub


    ''' <summary>
    ''' Stores the element's configuration under its instance name. When asked, it also hands that
    ''' configuration to every other object of the instance, matched by ObjectName. Names that are
    ''' not tracked are ignored.
    ''' </summary>
    Public Sub ChangedElement(element As OBJSimpleMenu, Optional updateAllInstances As Boolean = True)
        Dim name = element.MenuInstance.Name
        If Not cacheInstances.ContainsKey(name) Then
            Return
        End If
        menuConfigurationManager.UpdateConfiguration(name, element.MenuConfiguration)
        If updateAllInstances Then

            ' The list is taken here, so the worker does not read cacheInstances.
            Dim objectsOtherGroup = cacheInstances(name).Where(Function(e) e.ObjectName <> element.ObjectName).ToList()
            For Each o In objectsOtherGroup
                o.MenuConfiguration = element.MenuConfiguration
                If element.MenuConfiguration.KeepSameSizeInAllInstances Then
                    o.m_objectwrp.w = element.MenuConfiguration.Width
                    o.m_objectwrp.h = element.MenuConfiguration.Height
                End If
            Next

            Dim bw As New System.ComponentModel.BackgroundWorker() With {
                .WorkerSupportsCancellation = True
            }

            ' Kernel notifications and regeneration run on a thread-pool thread after this method
            ' returns. Any exception is discarded and leaves the remaining objects not
            ' regenerated.
            AddHandler bw.DoWork, Sub(sender, e)
                                      Try
                                          For i = 0 To objectsOtherGroup.Count - 1
                                              With objectsOtherGroup.ElementAt(i)
                                                  Kernel.ReflectPropertyChange(.ObjectName)
                                                  Kernel.ReflectSizeChange(.ObjectName)
                                                  .ReGenerate()
                                              End With

                                          Next
                                      Catch ex As Exception

                                      End Try
                                  End Sub

            bw.RunWorkerAsync()

        End If
    End Sub
    Public Function CanSwitchInstanceWithoutLosingData(instance As String) As Boolean
        Return Me.menuConfigurationManager.IsCacheSynced(instance)
    End Function

    ''' <summary>
    ''' Maps each instance name to the objects using it. EnsureCacheWellOrdered re-files objects
    ''' after their MenuInstance name changes.
    ''' </summary>
    Protected cacheInstances As New Dictionary(Of String, List(Of OBJSimpleMenu))
    Public Sub SwitchInstanceForElement(newInstance As String, element As OBJSimpleMenu)
        Dim instanceName = element.MenuInstance.Name

        If newInstance = instanceName Then
            Return
        End If

        ' The rename must come first, because EnsureCacheWellOrdered files the element by its
        ' current name. The old key then disappears if no other object uses it.
        element.MenuInstance.Name = newInstance

        EnsureCacheWellOrdered()

        LoadedElement(element, True)
    End Sub

    Public Sub CreateInstance(name As String, element As OBJSimpleMenu)
        Dim c = menuConfigurationManager.CreateConfiguration(name, False)

        If Not cacheInstances.ContainsKey(name) Then
            Call cacheInstances.Add(name, New List(Of OBJSimpleMenu))
        End If

        SwitchInstanceForElement(name, element)
    End Sub

    Public Sub RenameInstance(oldName As String, newName As String)
        If oldName = newName Then
            Return
        End If
        If (Not cacheInstances.ContainsKey(oldName)) Then
            Return
        End If
        ' The list moves to the new key, each object takes the new name, and then the stored
        ' configuration is renamed, so map, objects and storage agree.
        cacheInstances.RenameKey(oldName, newName)
        For Each element In cacheInstances(newName)
            element.MenuInstance.Name = newName
        Next

        menuConfigurationManager.RenameConfiguration(oldName, newName)
    End Sub

    Public Sub DeleteInstance(name As String)
        If (Not cacheInstances.ContainsKey(name)) Then
            Return
        End If

        Dim nname = BidonInstanceName

        ' The begin and end marks group the per-object undo entries pushed below.
        m_kernel.UndoPropertyMarkBegin(False)
        menuConfigurationManager.DeleteConfiguration(name)
        Dim emptysimplemenu = MenuConfigurationFactory.CreateEmptyConfiguration()
        emptysimplemenu.KeepSameSizeInAllInstances = False
        ' Each object is recorded for undo before it changes. It then moves to the placeholder
        ' name, with one empty configuration shared by all of them.
        For Each element In cacheInstances(name)
            m_kernel.PushUndoModifyObject((element.m_objectwrp), False)
            element.MenuInstance.Name = nname
            element.MenuConfiguration = emptysimplemenu
        Next

        ' The list is re-keyed rather than emptied, so the objects stay tracked under the
        ' placeholder name.
        cacheInstances.RenameKey(name, nname)

        m_kernel.UndoPropertyMarkEnd(False)
    End Sub

    Public Sub ResetInstance(name As String)
        If (Not cacheInstances.ContainsKey(name)) Then
            Return
        End If
        ' The fresh sample takes the size of the first tracked object, so resetting does not
        ' resize the menus.
        Dim config = MenuConfigurationFactory.CreateDefaultConfiguration(Kernel)
        If cacheInstances(name).Any() Then
            config.Width = cacheInstances(name).First().m_objectwrp.w
            config.Height = cacheInstances(name).First().m_objectwrp.h
        End If

        menuConfigurationManager.UpdateConfiguration(name, config)

        ' Unlike ChangedElement, this does notification and regeneration on the calling thread.
        For Each element In cacheInstances(name)
            element.MenuConfiguration = config
            Kernel.ReflectPropertyChange(element.ObjectName)
            Kernel.ReflectSizeChange(element.ObjectName)
            element.ReGenerate()
        Next

    End Sub

    Public Sub SavedElement(element As OBJSimpleMenu)
        If IsNothing(Kernel) Then
            Kernel = element.GetKernel()
        End If
        Dim name = element.MenuInstance.Name

        If (cacheInstances.ContainsKey(name)) Then
            menuConfigurationManager.SaveConfigurationToFile(name, element.MenuConfiguration)
        End If
    End Sub
    Public Sub DisposedElement(element As OBJSimpleMenu)
        Dim name = element.MenuInstance.Name
        If (Not cacheInstances.ContainsKey(name)) Then
            Return
        End If
        Dim objDisposedOnOtherInstances = cacheInstances(name)

        objDisposedOnOtherInstances.Remove(element)

        ' When the last object leaves, the instance's key is removed and its configuration is
        ' released.
        If Not objDisposedOnOtherInstances.Any() Then
            cacheInstances.Remove(name)
            menuConfigurationManager.ReleaseConfiguration(name)
        End If

    End Sub
    Public Function FindValidInstanceName() As String
        ' Probes for menu1, menu2 and so on as files in the working directory and returns the
        ' first unused name without its extension. With menu1 and menu2 present, it returns menu3.
        ' Names held only in memory are not checked.
        Dim path = menuConfigurationManager.WorkingDirectory

        For i As Integer = 1 To 999999
            Dim _file = System.IO.Path.Combine(path, $"menu{i.ToString() & menuConfigurationManager.FileExtension}")
            If (Not System.IO.File.Exists(_file)) Then
                Return $"menu{i.ToString()}"
            End If
        Next

        Return $"menu {System.Guid.NewGuid().ToString()}"
    End Function

    Protected Sub LunchGarbageColector(Optional releaseConfiguration As Boolean = True)
        ' Drops keys whose list is empty and, unless told not to, releases their configurations.
        Dim removeKey = cacheInstances.Where(Function(keyValue) Not keyValue.Value.Any()).Select(Function(keyValue) keyValue.Key).ToList()
        For Each x In removeKey
            cacheInstances.Remove(x)
            If releaseConfiguration Then
                Call menuConfigurationManager.ReleaseConfiguration(x)
            End If
        Next
    End Sub
    Protected Sub EnsureCacheWellOrdered()

        ' Flattening and rebuilding moves every object under the name it now carries and collapses
        ' an object listed twice. It also drops keys left without objects, without releasing their
        ' configurations.
        Dim objects = cacheInstances.Values.SelectMany(Function(x) x).ToList()
        cacheInstances.Clear()
        For Each o In objects
            If Not cacheInstances.ContainsKey(o.MenuInstance.Name) Then
                cacheInstances.Add(o.MenuInstance.Name, New List(Of OBJSimpleMenu))
            End If
            If Not cacheInstances(o.MenuInstance.Name).Contains(o) Then
                cacheInstances(o.MenuInstance.Name).Add(o)
            End If
        Next
    End Sub

End Class
