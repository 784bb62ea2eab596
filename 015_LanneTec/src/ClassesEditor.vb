' Property-grid editors and one converter for designer objects. The drop-down editors host a user
' control through the grid's IWindowsFormsEditorService, and the modal editors open a file or
' color chooser. Each editor accepts either one selected instance or an Array of instances from a
' multiple selection, and takes the property grid and kernel from the first one. After a confirmed
' edit it writes the result to the selected objects, then calls UndoPropertyMarkEnd(True) and
' ForceEventObjectModified on the kernel. The rollover and event editors call PushUndoScript
' first, because they rewrite script functions instead of a property value.
Imports System.Drawing.Design
Imports System.ComponentModel
Imports LMUtilRes11
Imports LMHypKernelWrp11

''' <summary>
''' Reports no edit style, so the grid shows neither a button nor a drop-down arrow for properties
''' that use this editor and never calls EditValue.
''' </summary>
Public Class CLinksEditor

    Inherits UITypeEditor

    Public Sub New()

    End Sub

    Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        GetEditStyle = UITypeEditorEditStyle.None

    End Function

End Class
'CToolTipEditor
Public Class CToolTipEditor

    Inherits UITypeEditor

    Public Sub New()

    End Sub

    ''' <summary>
    ''' DropDown makes the grid show an arrow; clicking it calls EditValue, which hosts a
    ''' UCStringEditor in the drop-down.
    ''' </summary>
    Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        GetEditStyle = UITypeEditorEditStyle.DropDown

    End Function
    ''' <summary>
    ''' The text is edited in a drop-down control and, on OK, copied to the ToolTip of every
    ''' selected object. On cancel the incoming value is returned untouched.
    ''' </summary>
    Public Overloads Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object

        Dim str As String
        Dim propobject As ClassBasePropertiesObject
        ' With a multiple selection the first element supplies the grid and kernel, and a Nothing
        ' value becomes an empty string, so the control always receives a string.
        If TypeOf (context.Instance) Is Array Then
            propobject = CType(CType(context.Instance, Array)(0), ClassBasePropertiesObject)
            If value Is Nothing Then
                str = ""
            Else
                str = CType(value, String)
            End If
        Else
            propobject = CType(context.Instance, ClassBasePropertiesObject)
            str = CType(value, String)
        End If

        Dim edservice As System.Windows.Forms.Design.IWindowsFormsEditorService = provider.GetService(GetType(System.Windows.Forms.Design.IWindowsFormsEditorService))

        Dim ucstr As UCStringEditor
        ucstr = New UCStringEditor
        ucstr.EditText = str
        ' Light yellow background for the editing box.
        ucstr.Txt.BackColor = System.Drawing.Color.FromArgb(255, 255, 225)
        ucstr.m_service = edservice
        ' boite d'edition gereable hors du property grid
        Dim utild As New PositionDlgInPropertygrid
        ' Places the control relative to the object's property grid before the blocking ShowDialog
        ' call below.
        utild.Position(propobject.m_propertygrid, ucstr)
        edservice.ShowDialog(ucstr)
        ' Only OK writes anything; any other result leaves the objects, the undo state and the
        ' return value unchanged.
        If ucstr.DialogResult = DialogResult.OK Then
            If TypeOf (context.Instance) Is Array Then
                Dim arrayobjects As Array = CType(context.Instance, Array)
                Dim i1 As Object
                ' The same edited text goes to each selected object, whatever each one held
                ' before.
                For i1 = 0 To arrayobjects.Length - 1
                    CType(arrayobjects(i1), ClassBasePropertiesObject).ToolTip = ucstr.EditText
                Next
            Else
                propobject.ToolTip = ucstr.EditText

            End If
            value = ucstr.EditText
            ' The undo mark is closed before the modified event is raised, and both go through the
            ' first object's kernel in a multiple selection.
            propobject.m_kernel.UndoPropertyMarkEnd(True)
            propobject.m_kernel.ForceEventObjectModified()
        End If
        ' The control is disposed whether or not the edit was confirmed.
        ucstr.Dispose()
        ucstr = Nothing

        ' The written text is returned, so a grid that assigns the returned value keeps it.
        Return value

    End Function


End Class
Public Class CRollOverEditor

    Inherits UITypeEditor

    Public Sub New()

    End Sub

    ''' <summary>
    ''' DropDown style; EditValue shows a UCRollOver list of objects to check.
    ''' </summary>
    Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        GetEditStyle = UITypeEditorEditStyle.DropDown

    End Function

    ''' <summary>
    ''' Edits the objects listed in script functions named after the object, not a stored property
    ''' value. The value is returned unchanged, so the grid assigns nothing new.
    ''' </summary>
    Public Overloads Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object

        Dim objetfunction As ClassBasePropertiesObject
        Dim nominstance As Object = ""
        Dim listrollover() As String

        Dim edservice As System.Windows.Forms.Design.IWindowsFormsEditorService = provider.GetService(GetType(System.Windows.Forms.Design.IWindowsFormsEditorService))

        If TypeOf (context.Instance) Is Array Then
            Dim arrayobjects As Array = CType(context.Instance, Array)
            ' The first element may be a ClassBasePropertiesObject or a CLink. For a CLink its
            ' m_netobject is used, and "_" plus the branch name is added so the function names are
            ' specific to that branch.
            If TypeOf (arrayobjects(0)) Is ClassBasePropertiesObject Then
                objetfunction = CType(arrayobjects(0), ClassBasePropertiesObject)
            Else
                Dim clk As CLink = CType(arrayobjects(0), CLink)
                objetfunction = clk.m_netobject
                nominstance = "_" + clk.GetBranchName
            End If
            ' Pas besoin en multi sélection car on écrase toute les valeurs à chaque fois


        ElseIf TypeOf (context.Instance) Is ClassBasePropertiesObject Then
            objetfunction = CType(context.Instance, ClassBasePropertiesObject)

        Else
            Dim clk As CLink = CType(context.Instance, CLink)
            objetfunction = clk.m_netobject
            nominstance = "_" + clk.GetBranchName
        End If

        Dim ucrol As New UCRollOver

        ' recherche des objets cliquable dans la fonction
        Dim nomfunc As String = objetfunction.m_object.objectname + nominstance + "_OnMouseEnter"
        ' For example, object "Btn" with branch "B1" gives "Btn_B1_OnMouseEnter". Current entries
        ' are read only for a single selection; in a multiple selection the list stays Nothing, so
        ' the control starts from nothing checked.
        If Not TypeOf (context.Instance) Is Array Then
            objetfunction.m_scriptparser.GetRollOverObjectsInFunction(objetfunction.m_kernel.LMScript, nomfunc, listrollover)
        End If

        ' The control gets the editor service, the kernel and the current list, which may be
        ' Nothing.
        ucrol.Init(edservice, objetfunction.m_kernel, listrollover)
        ' boite d'edition gereable hors du property grid
        Dim utild As New PositionDlgInPropertygrid
        utild.Position(objetfunction.m_propertygrid, ucrol)


        edservice.ShowDialog(ucrol)
        If ucrol.DialogResult = DialogResult.OK Then

            ' The list is rebuilt from the checked items, growing by one slot per item with ReDim
            ' Preserve. If nothing is checked it stays Nothing.
            listrollover = Nothing
            Dim i As Object
            For i = 0 To ucrol.lbRollOver.CheckedItemsCount - 1
                ReDim Preserve listrollover(i)
                listrollover(i) = ucrol.lbRollOver.GetCheckedItem(i)
            Next

            ' The script undo is pushed before any function is rewritten, so the whole edit can be
            ' undone as one step.
            objetfunction.m_kernel.PushUndoScript(True)

            objetfunction.m_kernel.HideVisibleStateToObjects(listrollover)

            If TypeOf (context.Instance) Is Array Then
                Dim arrayobjects As Array = CType(context.Instance, Array)
                Dim i1 As Object
                For i1 = 0 To arrayobjects.Length - 1

                    ' A selection can mix plain objects and CLinks, so each element resolves its
                    ' own owner and suffix.
                    If TypeOf (arrayobjects(i1)) Is ClassBasePropertiesObject Then
                        objetfunction = CType(arrayobjects(i1), ClassBasePropertiesObject)
                        ' Resetting the suffix stops a previous CLink's "_branch" from being added
                        ' to a plain object's function names.
                        nominstance = ""
                    Else
                        Dim clk As CLink = CType(arrayobjects(i1), CLink)
                        objetfunction = clk.m_netobject
                        nominstance = "_" + clk.GetBranchName
                    End If

                    nomfunc = objetfunction.m_object.objectname + nominstance + "_OnMouseEnter"
                    ' OnMouseEnter is written with the flag -1 and OnMouseLeave with 0, both with
                    ' the same checked list.
                    objetfunction.m_scriptparser.SetRollOverObjectsInFunction(objetfunction.m_kernel.LMScript, nomfunc, listrollover, -1, objetfunction.m_kernel.LMScript)

                    nomfunc = objetfunction.m_object.objectname + nominstance + "_OnMouseLeave"
                    objetfunction.m_scriptparser.SetRollOverObjectsInFunction(objetfunction.m_kernel.LMScript, nomfunc, listrollover, 0, objetfunction.m_kernel.LMScript)

                    objetfunction.m_kernel.HideVisibleStateToObjects(listrollover)

                Next
            Else
                ' The single instance is resolved again, because objetfunction may be reused from
                ' the reading step above and this branch must match the type of context.Instance.
                If TypeOf (context.Instance) Is ClassBasePropertiesObject Then
                    objetfunction = CType(context.Instance, ClassBasePropertiesObject)
                Else
                    Dim clk As CLink = CType(context.Instance, CLink)
                    objetfunction = clk.m_netobject
                    nominstance = "_" + clk.GetBranchName
                End If

                nomfunc = objetfunction.m_object.objectname + nominstance + "_OnMouseEnter"
                objetfunction.m_scriptparser.SetRollOverObjectsInFunction(objetfunction.m_kernel.LMScript, nomfunc, listrollover, -1, objetfunction.m_kernel.LMScript)

                nomfunc = objetfunction.m_object.objectname + nominstance + "_OnMouseLeave"
                objetfunction.m_scriptparser.SetRollOverObjectsInFunction(objetfunction.m_kernel.LMScript, nomfunc, listrollover, 0, objetfunction.m_kernel.LMScript)

                objetfunction.m_kernel.HideVisibleStateToObjects(listrollover)
            End If
            ' The undo mark is closed on the kernel of the last object resolved.
            objetfunction.m_kernel.UndoPropertyMarkEnd(True)
            objetfunction.m_kernel.ForceEventObjectModified()


        End If
        ucrol.Dispose()

        Return value

    End Function


End Class
Public Class CEventActionEditor

    Inherits UITypeEditor

    Public Sub New()

    End Sub

    ''' <summary>
    ''' The drop-down is offered only for a single selection; with no context or a multiple
    ''' selection the property cannot be edited here.
    ''' </summary>
    Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        If context Is Nothing Then
            GetEditStyle = UITypeEditorEditStyle.None
        Else
            If TypeOf (context.Instance) Is Array Then
                GetEditStyle = UITypeEditorEditStyle.None
            Else
                GetEditStyle = UITypeEditorEditStyle.DropDown
            End If
        End If
    End Function

    ''' <summary>
    ''' Event names and descriptions are loaded into a UCEventAction control, and on OK the control
    ''' saves its changes back to the object itself.
    ''' </summary>
    Public Overloads Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object

        Dim objetfunction As ClassBasePropertiesObject
        Dim nominstance As Object = ""
        Dim listevenements() As String
        Dim liststreventments() As String
        Dim obj As CLMObject

        Dim edservice As System.Windows.Forms.Design.IWindowsFormsEditorService = provider.GetService(GetType(System.Windows.Forms.Design.IWindowsFormsEditorService))

        ' A plain object lists events from its m_object. A CLink lists its own events and passes
        ' the "_branch" suffix so the control can build branch-specific names.
        If TypeOf (context.Instance) Is ClassBasePropertiesObject Then
            objetfunction = CType(context.Instance, ClassBasePropertiesObject)
            obj = objetfunction.m_object
            obj.GetEventsName(listevenements)
            obj.GetEventsDescription(liststreventments)
        Else
            Dim clk As CLink = CType(context.Instance, CLink)
            obj = clk.Objet
            objetfunction = clk.m_netobject
            nominstance = "_" + clk.GetBranchName
            clk.GetEventsName(listevenements)
            clk.GetEventsDescription(liststreventments)
        End If

        Dim ucea As New UCEventAction

        ucea.Init(edservice, obj, nominstance, listevenements, liststreventments)

        ' boite d'edition gereable hors du property grid
        Dim utild As New PositionDlgInPropertygrid
        utild.Position(objetfunction.m_propertygrid, ucea)


        edservice.ShowDialog(ucea)
        If ucea.DialogResult = DialogResult.OK Then
            ' The script undo is pushed before SaveToObject changes anything.
            objetfunction.m_kernel.PushUndoScript(True)

            ucea.SaveToObject()

            objetfunction.m_kernel.UndoPropertyMarkEnd(True)
            objetfunction.m_kernel.ForceEventObjectModified()
        End If
        ucea.Dispose()

        ' The changes are made through SaveToObject, so the grid gets its original value back.
        Return value

    End Function


End Class
Public Class COpenImageFileEditor

    Inherits UITypeEditor

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Modal style makes the grid show an ellipsis button, which opens a file chooser.
    ''' </summary>
    Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        GetEditStyle = UITypeEditorEditStyle.Modal

    End Function
    ''' <summary>
    ''' Hook returning the kernel for an edited object; EditValue calls it for the open-file helper
    ''' and the undo and modified calls, and this base version returns Nothing.
    ''' </summary>
    Public Overridable Function GetKernel(ByVal objet As Object) As Object
        Return Nothing
    End Function
    ''' <summary>
    ''' Hook supplying the object that holds the property grid used to place the file dialog; this
    ''' base version returns Nothing.
    ''' </summary>
    Public Overridable Function GetClassBasePropertiesObject(ByVal objet As Object) As ClassBasePropertiesObject
        Return Nothing
    End Function

    ''' <summary>
    ''' Asks for an image file and, if one is chosen, sends its path to SetValue for each selected
    ''' object.
    ''' </summary>
    Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object

        Dim objeted As Object

        If TypeOf (context.Instance) Is Array Then
            objeted = CType(context.Instance, Array)(0)
        Else
            objeted = context.Instance
        End If

        Dim openfile As New ClassOpenFile
        openfile.m_kernel = GetKernel(objeted)

        Dim sfichier As String = ""

        Dim propg As System.Windows.Forms.PropertyGrid = GetClassBasePropertiesObject(objeted).m_propertygrid

        Dim result As String = ""
        ' An empty string means no file was chosen; the method then returns early with the old
        ' value and without touching the undo state.
        sfichier = openfile.GetImageFile(propg, result, True)

        If sfichier = "" Then Return value
        If TypeOf (context.Instance) Is Array Then
            Dim arrayobjects As Array = CType(context.Instance, Array)
            Dim i As Object
            For i = 0 To arrayobjects.Length - 1
                SetValue(arrayobjects(i), sfichier)
            Next

        Else
            SetValue(objeted, sfichier)
        End If
        value = sfichier

        ' The kernel comes from the first selected object, even when several objects were updated.
        GetKernel(objeted).UndoPropertyMarkEnd(True)
        GetKernel(objeted).ForceEventObjectModified()
        Return value

    End Function
    ''' <summary>
    ''' Hook that stores the chosen string on one object; this base version does nothing, so nothing
    ''' is stored unless it is overridden.
    ''' </summary>
    Public Overridable Sub SetValue(ByVal objet As Object, ByVal str As String)


    End Sub
End Class
Public Class CColorEditor
    Inherits UITypeEditor

    Public Sub New()

    End Sub

    Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        GetEditStyle = UITypeEditorEditStyle.Modal

    End Function
    Public Overridable Function GetKernel(ByVal objet As Object) As Object
        Return Nothing
    End Function
    Public Overridable Function GetFormOwner(ByVal objet As Object) As Form
        Return Nothing
    End Function

    ''' <summary>
    ''' Colors are stored as text "R, G, B". The current text seeds the color chooser, and the
    ''' chosen color is written back in the same format.
    ''' </summary>
    Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object

        Dim objeted As Object
        Dim Color1 As String
        If TypeOf (context.Instance) Is Array Then
            objeted = CType(context.Instance, Array)(0)
            If Not value Is Nothing Then
                Color1 = CType(value, String)
            End If
        Else
            objeted = context.Instance
            Color1 = CType(value, String)
        End If
        Dim rougeinit As Integer = 0
        Dim vertinit As Integer = 0
        Dim bleuinit As Integer = 0
        ' An empty or missing string starts the chooser at black. Otherwise the parts are split on
        ' commas, so "255, 128, 0" becomes "255", " 128" and " 0", which CInt reads as 255, 128
        ' and 0.
        If Not (Color1 Is Nothing) AndAlso Color1 <> "" Then
            Dim colort() As String = Split(Color1, ",")
            rougeinit = CInt(colort(0))
            vertinit = CInt(colort(1))
            bleuinit = CInt(colort(2))
        End If

        Dim util As New LanneTec.Util
        Dim Color As System.Drawing.Color

        ' ChooseColor returns False when no color is confirmed, and the old value is then returned
        ' unchanged.
        Dim chooseColor As Boolean = util.ChooseColor(GetKernel(objeted), GetFormOwner(objeted), System.Drawing.Color.FromArgb(rougeinit, vertinit, bleuinit), Color)

        If Not chooseColor Then Return value

        rougeinit = Color.R
        vertinit = Color.G
        bleuinit = Color.B

        ' Joining with ", " gives the text that the parsing above reads back, for example 10, 20,
        ' 30 becomes "10, 20, 30".
        Dim result As String = CStr(rougeinit) + ", " + CStr(vertinit) + ", " + CStr(bleuinit)

        If TypeOf (context.Instance) Is Array Then
            Dim arrayobjects As Array = CType(context.Instance, Array)
            Dim i As Object
            For i = 0 To arrayobjects.Length - 1
                SetValue(arrayobjects(i), result)
            Next
        Else
            SetValue(objeted, result)
        End If
        value = result


        GetKernel(objeted).UndoPropertyMarkEnd(True)
        GetKernel(objeted).ForceEventObjectModified()

        Return value

    End Function
    ''' <summary>
    ''' Returning True makes the grid call PaintValue to draw a swatch beside the text.
    ''' </summary>
    Public Overloads Overrides Function GetPaintValueSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean

        Return True

    End Function
    Public Overloads Overrides Sub PaintValue(ByVal e As System.Drawing.Design.PaintValueEventArgs)

        ' White is only the starting value; an empty or missing value draws nothing at all.
        Dim rouge1 As Integer = 255
        Dim vert1 As Integer = 255
        Dim bleu1 As Integer = 255
        If Not e.Value Is Nothing Then
            If e.Value <> "" Then
                ' The same "R, G, B" text is parsed, and the swatch fills the bounds the grid
                ' gives it.
                Dim colort() As String = Split(e.Value, ",")
                rouge1 = CInt(colort(0))
                vert1 = CInt(colort(1))
                bleu1 = CInt(colort(2))

                Dim colorObj = New SolidBrush(System.Drawing.Color.FromArgb(rouge1, vert1, bleu1))
                e.Graphics.FillRectangle(colorObj, e.Bounds)
                colorObj.Dispose()
            End If

        End If

    End Sub
    ''' <summary>
    ''' Hook that stores the color string on one object; this base version does nothing.
    ''' </summary>
    Public Overridable Sub SetValue(ByVal objet As Object, ByVal str As String)


    End Sub

End Class
''' <summary>
''' String converter for palette colors: the grid shows the text from VBHelpers.ConvertColorName and
''' offers no list of standard values.
''' </summary>
Public Class CColorPaletteNoEditableConverter

    Inherits System.ComponentModel.StringConverter

#Region "Methodes"

    ''' <summary>
    ''' zone editable ou non
    ''' </summary>
    ''' <param name="context"></param>
    ''' <returns></returns>
    ''' <remarks>false : pas de zone editable</remarks>
    Public Overloads Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' interdit la saisie manuelle
    ''' </summary>
    ''' <param name="context"></param>
    ''' <returns></returns>
    ''' <remarks>true : saisie interdite</remarks>
    Public Overloads Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overloads Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object
        If destinationType Is GetType(System.String) Then
            ' Only conversion to String goes through the color-name helper; other target types use
            ' the base StringConverter.
            Return VBHelpers.ConvertColorName(CStr(value))
        Else
            Return MyBase.ConvertTo(context, culture, value, destinationType)
        End If
    End Function

#End Region

End Class
